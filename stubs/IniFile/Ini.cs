// Stand-in for the IniFile library, which is not served as a package here: an INI file as a list
// of named sections, each a list of name=value properties, read from and saved to a file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace IniFile.Items
{
    /// <summary>An item of an INI file that has a name: a property (name=value).</summary>
    public abstract class MajorIniItem
    {
        protected MajorIniItem(string name) { Name = name; }

        public string Name { get; set; }
    }
}

namespace IniFile
{
    /// <summary>A name=value line of a section.</summary>
    public class Property : Items.MajorIniItem
    {
        public Property(string name, object value) : base(name)
        {
            Value = value == null ? "" : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
        }

        public string Value { get; set; }
    }

    /// <summary>A [section] and its properties, in file order.</summary>
    public class Section : IEnumerable<Property>
    {
        private readonly List<Property> _properties = new List<Property>();

        public Section(string name) { Name = name; }

        public string Name { get; set; }

        public void Add(Property property) { _properties.Add(property); }

        /// <summary>The value of the named property (names in any case), or null when absent.</summary>
        public string this[string name]
        {
            get
            {
                var p = _properties.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                return p?.Value;
            }
        }

        public IEnumerator<Property> GetEnumerator() => _properties.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>An INI file: its sections, in file order.</summary>
    public class Ini : IEnumerable<Section>
    {
        private readonly List<Section> _sections = new List<Section>();

        public Ini() { }

        /// <summary>Reads the file; lines starting with ; or # are comments.</summary>
        public Ini(string fileName)
        {
            Section current = null;
            foreach (var raw in File.ReadAllLines(fileName))
            {
                var line = raw.Trim();
                if (line.Length == 0 || line.StartsWith(";") || line.StartsWith("#")) continue;
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    current = new Section(line.Substring(1, line.Length - 2).Trim());
                    _sections.Add(current);
                    continue;
                }
                if (current == null) continue;
                int eq = line.IndexOf('=');
                if (eq < 0) current.Add(new Property(line, ""));
                else current.Add(new Property(line.Substring(0, eq).Trim(), line.Substring(eq + 1).Trim()));
            }
        }

        public void Add(Section section) { _sections.Add(section); }

        /// <summary>The named section (names in any case), or null when absent.</summary>
        public Section this[string name] =>
            _sections.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));

        public void SaveTo(string fileName)
        {
            var sb = new StringBuilder();
            foreach (var s in _sections)
            {
                sb.Append('[').Append(s.Name).Append(']').AppendLine();
                foreach (var p in s) sb.Append(p.Name).Append('=').Append(p.Value).AppendLine();
                sb.AppendLine();
            }
            File.WriteAllText(fileName, sb.ToString());
        }

        public IEnumerator<Section> GetEnumerator() => _sections.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
