/*
 * Adds table editing on top of HtmlObject by calling the DOM table methods through InvokeMember.
 * Every change raises ElementPropertyChanged, and changes reported by the BorderManager are
 * forwarded to it. DeleteWithoutContent turns the table into its cells' markup and raises
 * DeleteElement.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace System.Windows.Forms
{
	public class HtmlTable : HtmlObject
	{
		internal HtmlTable(HtmlElement element, HtmlEditor editor)
			: base(element, editor)
		{
			this.Border = new BorderManager(this);
			this.Border.PropertyChanged += (o, args) => OnElementPropertyChanged();
		}

		public string Caption
		{
			get
			{
				var captions = _element.GetElementsByTagName("caption");
				// Uses the first caption found under the table, or null when there is none.
				return captions.Count > 0 ? captions[0].InnerText : null;
			}
			set
			{
				var captions = _element.GetElementsByTagName("caption");
				if (string.IsNullOrEmpty(value))
				{
					if (captions.Count > 0)
						_editor.WebBrowser.RemoveElement(captions[0]);
				}
				else
				{
					// createCaption returns the existing caption or makes one. If no wrapper is
					// found for the result, the first caption is reused or a new one is put first
					// in the table.
					var cap = _editor.FindElementByDomObject(_element.InvokeMember("createCaption"));
					if (cap != null)
					{
						cap.InnerText = value;
					}
					else
					{
						if (captions.Count > 0)
						{
							cap = captions[0];
						}
						else
						{
							cap = _element.Document.CreateElement("caption");
							_element.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterBegin, cap);
						}

						cap.InnerText = value;
					}
				}

				OnElementPropertyChanged();
			}
		}

		public BorderManager Border
		{
			get;
			private set;
		}

		public void InsertRow(int index = -1)
		{
			// Index -1 appends the row. The cell count comes from the first tr, which can be the
			// new empty row itself; zero cells falls back to 5.
			var tr = _editor.FindElementByDomObject(_element.InvokeMember("insertRow", index));
			if (tr != null)
			{
				int count = 5;
				var trs = _element.GetElementsByTagName("tr");
				if (trs.Count > 0)
				{
					count = trs[0].GetElementsByTagName("td").Count + trs[0].GetElementsByTagName("th").Count;
					if (count == 0)
						count = 5;
				}

				for (int i = 0; i < count; i++)
				{
					// Cells go in at increasing indices, so each one is added after the last.
					tr.InvokeMember("insertCell", i);
				}
			}

			OnElementPropertyChanged();
		}

		public void InsertColumn(int index = -1)
		{
			var trs = _element.GetElementsByTagName("tr");
			for (int i = 0; i < trs.Count; i++)
			{
				// With the default -1, a cell is appended to the end of each row.
				trs[i].InvokeMember("insertCell", index);
			}

			OnElementPropertyChanged();
		}

		public void DeleteRow(int index)
		{
			_element.InvokeMember("deleteRow", index);

			OnElementPropertyChanged();
		}

		public void DeleteColumn(int index)
		{
			var trs = _element.GetElementsByTagName("tr");
			foreach (HtmlElement tr in trs)
			{
				tr.InvokeMember("deleteCell", index);
			}

			OnElementPropertyChanged();
		}

		public void DeleteWithoutContent()
		{
			// Within each row, th cells come before td cells. Each non-empty cell adds its markup
			// plus "<br />" and a newline, so cells "a", "" and "b" give two lines.
			System.Text.StringBuilder sb = new System.Text.StringBuilder(_element.InnerHtml.Length);

			var trs = _element.GetElementsByTagName("tr");
			foreach (HtmlElement tr in trs)
			{
				List<HtmlElement> cells = new List<HtmlElement>();

				var cs = tr.GetElementsByTagName("th");
				foreach (HtmlElement c in cs)
					cells.Add(c);

				cs = tr.GetElementsByTagName("td");
				foreach (HtmlElement c in cs)
					cells.Add(c);

				foreach (HtmlElement cell in cells)
				{
					if (!string.IsNullOrEmpty(cell.InnerHtml))
					{
						sb.Append(cell.InnerHtml);
						sb.AppendLine("<br />");
					}
				}
			}

			// Several nodes keep the wrapping div. ReplaceElement raises ElementPropertyChanged
			// before DeleteElement is raised.
			ReplaceElement(sb.ToString());
			OnDeleteElement();
		}
	}
}
