// Host stand-in: the host's command line. The session reads command lines and prompt answers from one
// input (standard input or a script), in order; while it waits, open WinForms windows keep working.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace StandIn
{
    public static class CommandLine
    {
        private static readonly LinkedList<string> buffer = new LinkedList<string>();
        private static BlockingCollection<string> lines;
        private static bool ended;

        /// <summary>Where messages and prompts go: standard output unless set.</summary>
        public static TextWriter Output { get; set; } = Console.Out;
        /// <summary>Prints each prompt's answer after the prompt, as a typed line would show.</summary>
        public static bool Echo { get; set; } = true;
        /// <summary>True when the input has ended and every line is taken.</summary>
        public static bool Ended => ended;
        /// <summary>True while a prompt waits for its answer.</summary>
        public static bool Prompting { get; private set; }

        /// <summary>Takes the lines of a reader as the input (standard input when never set).</summary>
        public static void SetInput(TextReader reader)
        {
            ended = false;
            buffer.Clear();
            var l = lines = new BlockingCollection<string>();
            var t = new Thread(() => { string s; while ((s = reader.ReadLine()) != null) l.Add(s); l.CompleteAdding(); }) { IsBackground = true };
            t.Start();
        }

        /// <summary>Lines sent as if typed (SendStringToExecute): they run before the rest of the input.</summary>
        public static void Queue(string text)
        {
            var node = buffer.First;
            foreach (var part in text.Replace("\r", "").Split('\n'))
            {
                var p = part.Trim();
                if (p.Length == 0) continue;
                if (node == null) buffer.AddLast(p); else buffer.AddBefore(node, p);
            }
        }

        private static void Fill(int waitMs)
        {
            if (lines == null) SetInput(Console.In);
            if (buffer.Count == 0 && lines.TryTake(out var s, waitMs)) buffer.AddLast(s);
            if (buffer.Count == 0 && lines.IsCompleted) ended = true;
        }

        /// <summary>The next line if it is there already and passes the test; it is then taken.</summary>
        public static string TakeIf(Func<string, bool> test)
        {
            Fill(0);
            if (buffer.Count == 0 || !test(buffer.First.Value)) return null;
            var s = buffer.First.Value; buffer.RemoveFirst(); return s;
        }

        /// <summary>The next input line, or null at the end of the input; windows stay live while it waits.</summary>
        public static string ReadLine()
        {
            while (true)
            {
                Fill(20);
                if (buffer.Count > 0) { var s = buffer.First.Value; buffer.RemoveFirst(); return s; }
                if (ended) return null;
                if (System.Windows.Forms.Application.OpenForms.Count > 0) System.Windows.Forms.Application.DoEvents();
            }
        }

        /// <summary>Prints a prompt and returns the next line as its answer (null at the end of the input).</summary>
        public static string ReadAnswer(string prompt)
        {
            Write(prompt);
            Prompting = true;
            try
            {
                var s = ReadLine();
                if (Echo) Write((s ?? "*end of input*") + "\n");
                return s;
            }
            finally { Prompting = false; }
        }

        /// <summary>True when the last text written ended a line (or nothing was written).</summary>
        public static bool AtLineStart { get; private set; } = true;

        public static void Write(string text)
        {
            text = text.Replace("\r", "");
            if (text.Length == 0) return;
            Output.Write(text);
            Output.Flush();
            AtLineStart = text.EndsWith("\n");
        }
    }
}
