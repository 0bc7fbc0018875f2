/*
 * Writes one key into an INI file by loading all its lines, editing the list in memory and
 * rewriting the whole file, which is created if it is missing.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Zápis hodnot do INI souboru ([sekce], klic=hodnota); chybějící sekce nebo klíč se doplní
    /// </summary>
    public class IniFile
    {
        private string path;

        public IniFile(string INIPath)
        {
            path = INIPath;
        }

        public void IniWriteValue(string Section, string Key, string Value)
        {
            List<string> lines = File.Exists(path) ? new List<string>(File.ReadAllLines(path)) : new List<string>();
            int sectionLine = lines.FindIndex(l => l.Trim().Equals("[" + Section + "]", StringComparison.OrdinalIgnoreCase));
            if (sectionLine < 0)
            {
                lines.Add("[" + Section + "]");
                lines.Add(Key + "=" + Value);
            }
            else
            {
                int i = sectionLine + 1;
                // The scan stops at the next line starting with '[' or at the end; keys match on
                // the trimmed text before the first '=', so a line starting with '=' never
                // matches.
                for (; i < lines.Count && !lines[i].TrimStart().StartsWith("["); i++)
                {
                    int eq = lines[i].IndexOf('=');
                    if (eq > 0 && lines[i].Substring(0, eq).Trim().Equals(Key, StringComparison.OrdinalIgnoreCase))
                    {
                        lines[i] = Key + "=" + Value;
                        File.WriteAllLines(path, lines.ToArray());
                        return;
                    }
                }
                // i is now the next header's index or the line count: for [A], x=1, [B], a new key
                // y lands at index 2, just before [B].
                lines.Insert(i, Key + "=" + Value);
            }
            File.WriteAllLines(path, lines.ToArray());
        }
    }
}
