// Stand-in for the ConsoleControl library (namespace ConsoleControl): an embedded console written
// from what wEditor calls. It runs a process with redirected streams, shows its output and error
// text in a text box, and sends the line typed after the output to the process's input on Enter.
// The process events use ProcessInterface.ProcessEventArgs, which the project already holds.
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using ProcessInterface;

namespace ConsoleControl
{
    public class ConsoleEventArgs : EventArgs
    {
        public ConsoleEventArgs(string content)
        {
            Content = content;
        }

        public string Content { get; private set; }
    }

    public delegate void ConsoleEventHandler(object sender, ConsoleEventArgs args);

    public class ConsoleControl : UserControl
    {
        private readonly RichTextBox box = new RichTextBox();
        private Process process;
        private int inputStart;   // typed input begins here, after the last output

        /// <summary>Raised for each piece of text the console writes.</summary>
        public event ConsoleEventHandler OnConsoleOutput;

        public ConsoleControl()
        {
            box.Dock = DockStyle.Fill;
            box.BackColor = Color.Black;
            box.ForeColor = Color.White;
            box.Font = new Font(FontFamily.GenericMonospace, 9f);
            box.DetectUrls = false;
            box.WordWrap = false;
            box.KeyDown += BoxKeyDown;
            box.KeyPress += BoxKeyPress;
            Controls.Add(box);
            IsInputEnabled = true;
        }

        /// <summary>Whether the user may type input for the process.</summary>
        public bool IsInputEnabled { get; set; }

        /// <summary>When set, each typed character goes to the process at once instead of line by line.</summary>
        public bool SendKeyboardCommandsToProcess { get; set; }

        /// <summary>When set, the console also writes when a process starts and exits.</summary>
        public bool ShowDiagnostics { get; set; }

        private bool IsProcessRunning
        {
            get
            {
                try { return process != null && !process.HasExited; }
                catch (InvalidOperationException) { return false; }
            }
        }

        /// <summary>Starts fileName with the arguments; an empty workingDirectory keeps the current one.</summary>
        public void StartProcess(string fileName, string arguments, string workingDirectory)
        {
            ProcessStartInfo info = new ProcessStartInfo(fileName, arguments ?? "");
            if (!string.IsNullOrEmpty(workingDirectory)) info.WorkingDirectory = workingDirectory;
            info.UseShellExecute = false;
            info.CreateNoWindow = true;
            info.RedirectStandardInput = true;
            info.RedirectStandardOutput = true;
            info.RedirectStandardError = true;
            if (ShowDiagnostics) WriteOutput("Starting " + info.FileName + " " + info.Arguments + Environment.NewLine, Color.Yellow);
            Process started = new Process { StartInfo = info };
            started.Start();
            process = started;
            Thread output = Reader(started.StandardOutput);
            Thread error = Reader(started.StandardError);
            Thread waiter = new Thread(() =>
            {
                started.WaitForExit();
                output.Join();
                error.Join();
                Raise(OnProcessExit, new ProcessEventArgs(started.ExitCode));
            });
            waiter.IsBackground = true;
            waiter.Start();
        }

        public void StopProcess()
        {
            if (!IsProcessRunning) return;
            try { process.Kill(); }
            catch (InvalidOperationException) { }
        }

        // Writes to the process's input; the box already shows what was typed.
        private void WriteInput(string input)
        {
            if (!IsProcessRunning) return;
            process.StandardInput.Write(input);
            process.StandardInput.Flush();
        }

        // Reads a stream in blocks, so prompts without a line end show up too.
        private Thread Reader(StreamReader reader)
        {
            Thread thread = new Thread(() =>
            {
                char[] buffer = new char[1024];
                int read;
                while ((read = reader.Read(buffer, 0, buffer.Length)) > 0)
                    Raise(OnProcessOutput, new ProcessEventArgs(new string(buffer, 0, read)));
            });
            thread.IsBackground = true;
            thread.Start();
            return thread;
        }

        // Hands a process event to the UI thread.
        private void Raise(Action<ProcessEventArgs> handler, ProcessEventArgs args)
        {
            if (IsDisposed || !IsHandleCreated) return;
            try { BeginInvoke(handler, args); }
            catch (InvalidOperationException) { }
        }

        private void OnProcessOutput(ProcessEventArgs args)
        {
            WriteOutput(args.Content, Color.White);
        }

        private void OnProcessExit(ProcessEventArgs args)
        {
            if (ShowDiagnostics) WriteOutput(Environment.NewLine + "Process exited with code " + args.Code + Environment.NewLine, Color.Yellow);
        }

        private void WriteOutput(string output, Color color)
        {
            if (string.IsNullOrEmpty(output)) return;
            box.SelectionStart = box.TextLength;
            box.SelectionLength = 0;
            box.SelectionColor = color;
            box.AppendText(output);
            inputStart = box.TextLength;
            box.SelectionStart = inputStart;
            box.ScrollToCaret();
            ConsoleEventHandler handler = OnConsoleOutput;
            if (handler != null) handler(this, new ConsoleEventArgs(output));
        }

        private void BoxKeyDown(object sender, KeyEventArgs e)
        {
            // Output already written cannot be edited; typing goes at the end.
            bool beforeInput = box.SelectionStart < inputStart
                || (box.SelectionStart == inputStart && box.SelectionLength == 0 && e.KeyCode == Keys.Back);
            if (!IsInputEnabled || beforeInput && (e.KeyCode == Keys.Back || e.KeyCode == Keys.Delete))
            {
                if (!IsNavigation(e.KeyCode) && !e.Control) e.SuppressKeyPress = true;
                return;
            }
            if (e.KeyCode == Keys.Return)
            {
                e.SuppressKeyPress = true;
                string line = box.TextLength > inputStart ? box.Text.Substring(inputStart) : "";
                box.AppendText(Environment.NewLine);
                inputStart = box.TextLength;
                if (SendKeyboardCommandsToProcess) WriteInput(Environment.NewLine);
                else WriteInput(line + Environment.NewLine);
            }
        }

        private void BoxKeyPress(object sender, KeyPressEventArgs e)
        {
            if (!IsInputEnabled || char.IsControl(e.KeyChar)) return;
            if (box.SelectionStart < inputStart)
            {
                box.SelectionStart = box.TextLength;
                box.SelectionLength = 0;
            }
            if (SendKeyboardCommandsToProcess) WriteInput(e.KeyChar.ToString());
        }

        private static bool IsNavigation(Keys key)
        {
            return key == Keys.Left || key == Keys.Right || key == Keys.Up || key == Keys.Down
                || key == Keys.Home || key == Keys.End || key == Keys.PageUp || key == Keys.PageDown;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) StopProcess();
            base.Dispose(disposing);
        }
    }
}
