// Stand-in for the outside INI-file reader (imported as CivilEssentials.Org.Mentalis.Files): reads and writes
// "[section]" / "key=value" files, sections and keys compared without case, as the system's INI functions do.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace CivilEssentials.Org.Mentalis.Files
{
    public class IniReader
    {
        private readonly string file;

        public IniReader(string fileName) { file = Path.DirectorySeparatorChar == '/' ? fileName.Replace('\\', '/') : fileName; }

        /// <summary>The value of a key, or the default ("" without one) when the file, section or key is missing.</summary>
        public string ReadString(string section, string key, string defVal = "")
        {
            if (!File.Exists(file)) return defVal;
            string current = null;
            foreach (var raw in File.ReadAllLines(file))
            {
                var line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]")) { current = line.Substring(1, line.Length - 2).Trim(); continue; }
                int eq = line.IndexOf('=');
                if (eq > 0 && string.Equals(current, section, StringComparison.OrdinalIgnoreCase) && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    return line.Substring(eq + 1).Trim();
            }
            return defVal;
        }

        /// <summary>Sets a key, adding the section and key where they are missing and the file where it does not exist.</summary>
        public void Write(string section, string key, string value)
        {
            var lines = File.Exists(file) ? File.ReadAllLines(file).ToList() : new List<string>();
            int start = lines.FindIndex(l => string.Equals(l.Trim(), "[" + section + "]", StringComparison.OrdinalIgnoreCase));
            if (start < 0) { lines.Add("[" + section + "]"); lines.Add(key + "=" + value); }
            else
            {
                int end = lines.FindIndex(start + 1, l => l.Trim().StartsWith("["));
                if (end < 0) end = lines.Count;
                int at = lines.FindIndex(start + 1, end - start - 1, l => { int eq = l.IndexOf('='); return eq > 0 && string.Equals(l.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase); });
                if (at >= 0) lines[at] = key + "=" + value; else lines.Insert(end, key + "=" + value);
            }
            var dir = Path.GetDirectoryName(Path.GetFullPath(file));
            if (!Directory.Exists(dir)) Directory.CreateDirectory(dir);
            File.WriteAllLines(file, lines);
        }
    }
}
