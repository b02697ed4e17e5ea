/*
 * Incremental find and replace over the text of a ScintillaNET editor. A search builds a
 * FindResultCollection of start/end spans, either by plain substring scanning or from regex
 * matches with their groups and captures. The collection then hands out one span per call, and
 * Finder selects it in the editor. FindMode switches between building a fresh collection (START)
 * and stepping through the existing one (NEXT). Changing the search text, any replace-all and
 * every single replace send it back to START, and a single replace rewrites the whole editor text
 * and then shifts and prunes the stored spans.
 */
using System;

public class Finder
{
   bool IsRegex { get { return UseRegularexp; } }
   System.Text.RegularExpressions.RegexOptions _regexoption=System.Text.RegularExpressions.RegexOptions.IgnoreCase;
   FindResultCollection findResultCollection = new FindResultCollection();
   /// <summary>
   /// START means the next Find or ReplaceONE rebuilds the result list from the current editor
   /// text; NEXT means it steps through the list already built.
   /// </summary>
   FindMode FindMode = FindMode.START;

   String _toserach;
   /// <summary>
   /// timesPress is the 1-based number of the result shown last and times is the total found; when
   /// the two meet, the next FindPeek restarts, so with 3 results the status reads 1/3, 2/3, 3/3
   /// and then 1/3 again.
   /// </summary>
   int timesPress = 0;
   int times = 0;
  
   public bool UseRegularexp { get; set; }
   public bool IgnoreCase { get; set; }
   public ScintillaNET.Scintilla editor { get; set; }

   FindResult result;
  
   public string Find(string text, ScintillaNET.Scintilla _editor)
   {
       if (FindMode == FindMode.START) FindMode = FindMode.START;
       // A search text different from the previous call forces a rebuild; the same text continues
       // from the current position.
       if (_toserach != text)
       {
           FindMode = FindMode.START;
       }
       _toserach = text;
       editor = _editor;
      
       return FindPeek();
   }

   private string FindPeek()
   {
       // Wraps around once every counted result has been shown.
       if (timesPress > 0 && times >0 && timesPress == times)
       {
          resetFind();
       }
      
       if (_toserach.Length > 0)
       {
           if (FindMode == FindMode.START)
           {
               timesPress = 1;
               // times is the number of entries CreateResult added, which in regex mode includes
               // groups and captures, so it can exceed the number of matches.
               times =  CreateResult(_toserach);
               result = findResultCollection.GetResult();
               if (result != null)
               {
                   FindMode = FindMode.NEXT;
                   editor.SetSel(result.StartIndex, result.EndIndex);
                   int line = editor.LineFromPosition(editor.CurrentPosition);
                   return " Result " + timesPress.ToString() + " / " + times.ToString();
               }
               else
               {
                   return "Not found.";
               }
           }
           else
           {
               // NEXT mode only asks the collection for its next span; the collection turns around
               // at either end, so "End results" appears only when the list is empty.
               result = findResultCollection.GetResult();
               if (result != null)
               {
                   editor.SetSel(result.StartIndex, result.EndIndex);
                   int line = editor.LineFromPosition(editor.CurrentPosition);
                   timesPress++;
                   return " Result " + timesPress.ToString() + " / " + times.ToString();
               }
               else
               {
                   return "End results";
               }
           }
       }
       else
       {
           return "";
       }
   }



   public void ReplaceONE(string _tfind , string _trepla, ScintillaNET.Scintilla editor)
   {
      
       // When Find has left the mode at NEXT, the span it selected last is replaced without a
       // rebuild; otherwise results are rebuilt from _tfind and the first span is taken. Each call
       // ends back in START, so the next call searches the changed text afresh.
       if (FindMode == FindMode.START) { 
           this.editor = editor;
           CreateResult( _tfind );
           selectNextResult();
        
           editor.IndicatorClearRange(0, editor.TextLength);
           FindMode = FindMode.NEXT;
       
       }

       FindResult _lastfoundresult = findResultCollection.GetCurrentResult();
       if (_lastfoundresult != null)
         {
         string docText = editor.Text;
         // distance is the matched span's length and offset is how much the document grows or
         // shrinks, e.g. replacing a 3-character span with a 5-character replacement gives offset
         // 2.
         int distance = _lastfoundresult.EndIndex - _lastfoundresult.StartIndex;
        int offset = 0;
         if (IsRegex == false)
         {
             docText = docText.Remove(_lastfoundresult.StartIndex, distance);
             docText = docText.Insert(_lastfoundresult.StartIndex, _trepla);
             offset = _trepla.Length - distance;

         }
         else   
         {
             // In regex mode the pattern runs again on the matched substring alone, so
             // substitutions such as $1 in the replacement expand against that span.
             string replaceText = docText.Substring(_lastfoundresult.StartIndex, distance);
             replaceText = CompileRegEx(_tfind).Replace(replaceText, _trepla);
             docText = docText.Remove(_lastfoundresult.StartIndex, distance);
             docText = docText.Insert(_lastfoundresult.StartIndex, replaceText);
             offset = replaceText.Length - distance;
         }
         editor.Text = docText;
           // The offset is added to every stored span wherever it lies, and the replaced span is
           // then removed so traversal does not return to it.
           findResultCollection.UpdateIndices(offset);
           FindMode = FindMode.START;
           findResultCollection.RemoveResult(_lastfoundresult);
       }
   }

    internal void SkipThis(string _tfind)
    {
      
        // Only acts while the editor has a selection: it advances the selection to the next span,
        // then shifts all spans by the difference between _tfind's length and the length of result
        // (the span FindPeek assigned last) and drops that span.
        if (editor.SelectedText != "")
        {
            selectNextResult();
            if (result != null)
            {
                int distance = result.EndIndex - result.StartIndex;
              

                int offset = _tfind.Length - distance;
                findResultCollection.UpdateIndices(offset);
                findResultCollection.RemoveResult(result);
            }
            
        }
    }

    public void selectNextResult()
    {
        FindResult _fr = findResultCollection.GetResult();
        if (_fr != null)
        {
           editor.SetSel(_fr.StartIndex, _fr.EndIndex);
            int line = editor.LineFromPosition(editor.CurrentPosition);
        }
    }
    private System.Text.RegularExpressions.Regex CompileRegEx(String input)
   {
      
     
       try
       {
           // Case-insensitive matching is used only when IgnoreCase is set; any exception from an
           // invalid pattern yields null, which CreateResult and ReplaceAll check before use.
           return new System.Text.RegularExpressions.Regex(input, IgnoreCase ? _regexoption : System.Text.RegularExpressions.RegexOptions.None);
       }
       catch (Exception )
       {  
           return null;
       }
       
   }
     


    /// <summary>
    /// Returns the number of entries added to a fresh collection; the literal path delegates to
    /// SimpleFind.
    /// </summary>
    public int CreateResult(String searchText)
   {
       int SearchCount = 0;
       if (!IsRegex)
       {
           return SimpleFind( searchText);
           
       }
       findResultCollection = new FindResultCollection();

       System.Text.RegularExpressions.Regex rx = CompileRegEx(searchText);
       if (rx == null || editor == null) return 0;

       System.Text.RegularExpressions.Match match ;
       
      
       String docText = editor.Text;
       match = rx.Match(docText);
       
       while (match.Success)
       {
           // Zero-length matches are skipped, so a pattern like a* adds no empty spans.
           if (match.Value.Length > 0)
           {
               findResultCollection.Add(new FindResult(match));
               SearchCount++;
               // Each match adds itself, each numbered group one more span, and a group captured
               // more than once also adds every capture; e.g. (a)(b) on "ab" adds three entries:
               // 0-2, 0-1 and 1-2.
               if (match.Groups.Count > 1)
               {
                   for (int i = 1; i < match.Groups.Count; i++)
                   {
                       findResultCollection.Add(new FindResult(match.Groups[i]));
                       SearchCount++;
                       int capturecnt = match.Groups[i].Captures.Count;
                       if (capturecnt > 1)
                       {
                           for (int j = 0; j < capturecnt; j++)
                           {
                               findResultCollection.Add(new FindResult(match.Groups[i].Captures[j]));
                               SearchCount++;
                           }
                       }
                   }
               }
           }
           match = match.NextMatch();
       }
       return SearchCount;
       
   }

    /// <summary>
    /// Counts non-overlapping occurrences by resuming after each hit: "aaaa" with "aa" counts 2,
    /// "aaa" with "aa" counts 1.
    /// </summary>
    public  static int TimesCount(string text, string pattern)
    {
        int count = 0;
        int index = 0;

        while ((index = text.IndexOf(pattern, index)) != -1)
        {
            index += pattern.Length;
            count++;
        } 

        return count;
    }
 

    /// <summary>
    /// Returns the number of replacements made and resets to START so the next Find rebuilds
    /// against the new text.
    /// </summary>
    public int ReplaceAll(String _tfind, string _trepla, ScintillaNET.Scintilla editor)
   {
        int matchCount = 0;

        
        if (!IsRegex)
       {
           if (_tfind != "")
           {
               if (IgnoreCase == true)
               {
                   // The literal is escaped and the evaluator returns the replacement verbatim, so
                   // characters such as $ in it are not treated as substitutions.
                   editor.Text = System.Text.RegularExpressions.Regex.Replace(editor.Text, 
                                                System.Text.RegularExpressions.Regex.Escape(_tfind),
                       match=>{
                           matchCount++;
                           return _trepla;
                       }                      
                       , System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                   resetFind();
                   return matchCount;
               }
               else
               {
                   // The count is taken by TimesCount on the text as it was before replacement.
                   string _oldText = editor.Text;
                   editor.Text = editor.Text.Replace(_tfind, _trepla);
                   resetFind();
                   return TimesCount(_oldText, _tfind);
               }
               
           }
       }
        // An empty literal search text also falls through to this regex path.
        System.Text.RegularExpressions.Regex rx = CompileRegEx(_tfind);
        if (rx == null) return 0;

        editor.Text = rx.Replace(editor.Text, match => {
            matchCount++;
            // Result expands substitutions such as $1 in the replacement for each match.
            return match.Result(_trepla);

        }); 


        resetFind();
        return matchCount;

    }

    /// <summary>
    /// Only the mode is reset; the collection and counters stay until the next search rebuilds
    /// them.
    /// </summary>
    public void resetFind()
    {
        FindMode = FindMode.START;
    }

    public int SimpleFind(string searchText)
    {
        if (editor == null) return 0;

        // The collection is replaced before the empty check, so an empty search also clears
        // earlier results.
        findResultCollection = new FindResultCollection();
        if (string.IsNullOrEmpty(searchText)) return 0;

        String docText = editor.Text;
        // Case-insensitive search lowercases both strings, so stored spans are positions in the
        // lowercased copy.
        if (IgnoreCase == true)
        {
            docText = docText.ToLower();
            searchText = searchText.ToLower();
           
        }
        int index = 0;
        int found;
        while ((found = docText.IndexOf(searchText, index)) > -1)
        {
            // Scanning resumes after each hit, giving non-overlapping spans: "aaaa" with "aa"
            // yields 0-2 and 2-4.
            index = found + searchText.Length;
            findResultCollection.Add(new FindResult(found, index));
        }
        return TimesCount(docText, searchText);
    }
}

/// <summary>
/// Half-open span of the editor text, EndIndex being start plus length; Direction records which way
/// the collection was moving when it returned this span.
/// </summary>
public class FindResult
    {
        private int startIndex;
        private int endIndex;
        private FindDirection direction;

        public FindResult(int startIndex, int endIndex)
        {
            this.startIndex = startIndex;
            this.endIndex = endIndex;
        }

        public FindResult(System.Text.RegularExpressions.Match match)
        {
            startIndex = match.Index;
            endIndex =  match.Index + match.Length;
        }

        public FindResult(System.Text.RegularExpressions.Group group)
        {
            startIndex =  group.Index;
            endIndex = group.Index + group.Length;
        }

        public FindResult(System.Text.RegularExpressions.Capture capture)
        {
            startIndex = capture.Index;
            endIndex =  capture.Index + capture.Length;
        }

        public int StartIndex
        {
            get { return startIndex; }
            set { startIndex = value; }
        }

        public int EndIndex
        {
            get { return endIndex; }
            set { endIndex = value; }
        }

        public FindDirection Direction
        {
            get { return direction; }
            set { direction = value; }
        }
    }

    /// <summary>
    /// Hands out stored spans one per GetResult call, sweeping forward and back like a pendulum.
    /// </summary>
    public class FindResultCollection
    {
        System.Collections.ArrayList results;
        FindResult last_result;

        /// <summary>
        /// index is the position returned last, starting before the first entry; direction is +1 or
        /// -1.
        /// </summary>
        private int index = -1;
        private int direction = 1;


          public FindResultCollection()
        {
            results = new System.Collections.ArrayList();
        }


        public void Add(FindResult result)
        {
            this.results.Add(result);
        }

        public FindResult GetResult()
        {

            int results_count = results.Count;            
            
            if(results.Count == 0)
                return null;
            else if(results_count == 1)
            {
                last_result =  (FindResult)results[0];
                last_result.Direction = this.Direction;

                changeDirection();

                return last_result;
            }

            // Past either end it reverses and recurses, so the end entry is not repeated: with
            // three entries the order is 0, 1, 2, 1, 0, 1, 2. A single entry is always returned,
            // with direction flipped each call; an empty list gives null.
            index = index + direction;

            if(index >= results_count || index < 0)
            {
                changeDirection();
                return GetResult();
            }
            else
            {
                last_result =  (FindResult)results[index];
                last_result.Direction = this.Direction;
                return last_result;
            }

        }

        void changeDirection()
        {
            // Reversing also steps index back inside the range, so the recursive call moves to the
            // neighbour of the end entry.
            direction = -direction;
            index += direction;
        }

        public FindDirection Direction
        {
            get
            {
                return direction > 0 ? FindDirection.DOWN : FindDirection.UP;
            }
            set
            {
                direction = value == FindDirection.DOWN ? 1 : -1;
            }
        }

        public FindResult GetCurrentResult()
        {
            return last_result;
        }

        public void UpdateIndices(int offset)
        {
            foreach(FindResult res in this.results)
            {
                res.StartIndex = res.StartIndex + offset;
                res.EndIndex = res.EndIndex + offset ;
            }
        }

        public void RemoveResult(FindResult result)
        {
            this.results.Remove(result);
            // Stepping index back one place means that, during a forward sweep, the next GetResult
            // lands on the entry that slid into the removed slot; that entry becomes the current
            // result, or null if the list is now empty.
            index += (-direction);
            last_result = GetResult();
        }
    }
