// The project's own small C# helper library that 011_Integrations imports as csharpworkarounds:
// text cleaning for XML and HTML (csUtil) and a name/value pair (NameValue).
using System.Linq;
using System.Text;
using HtmlAgilityPack;

namespace csharpworkarounds
{
    public static class csUtil
    {
        /// <summary>Drops the characters XML 1.0 does not allow; Nothing gives Nothing.</summary>
        public static string CleanInvalidXmlChars(string text)
        {
            if (text == null) return null;
            var sb = new StringBuilder(text.Length);
            for (int i = 0; i < text.Length; i++)
            {
                char c = text[i];
                if (char.IsHighSurrogate(c) && i + 1 < text.Length && char.IsLowSurrogate(text[i + 1]))
                {
                    sb.Append(c).Append(text[++i]);
                }
                else if (c == 0x9 || c == 0xA || c == 0xD || (c >= 0x20 && c <= 0xD7FF) || (c >= 0xE000 && c <= 0xFFFD))
                {
                    sb.Append(c);
                }
            }
            return sb.ToString();
        }

        /// <summary>Removes scripts, styles, comments and event attributes, keeping the rest of the markup.</summary>
        public static string CleanHtml(string html)
        {
            if (string.IsNullOrEmpty(html)) return html;
            var doc = new HtmlDocument();
            doc.LoadHtml(html);
            foreach (var n in doc.DocumentNode.Descendants().Where(n => n.Name == "script" || n.Name == "style" || n.NodeType == HtmlNodeType.Comment).ToList())
                n.Remove();
            foreach (var n in doc.DocumentNode.Descendants())
                foreach (var a in n.Attributes.Where(a => a.Name.StartsWith("on")).ToList())
                    a.Remove();
            return doc.DocumentNode.OuterHtml;
        }

        /// <summary>The text of an HTML fragment with entities decoded; block ends become spaces.</summary>
        public static string TextFromHTML(string html)
        {
            if (string.IsNullOrEmpty(html)) return html;
            var doc = new HtmlDocument();
            doc.LoadHtml(CleanHtml(html));
            foreach (var n in doc.DocumentNode.Descendants().Where(n => n.Name == "br" || n.Name == "p" || n.Name == "li" || n.Name == "div").ToList())
                n.ParentNode.InsertAfter(doc.CreateTextNode(" "), n);
            var text = HtmlEntity.DeEntitize(doc.DocumentNode.InnerText);
            return string.Join(" ", text.Split(new[] { ' ', '\t', '\r', '\n' }, System.StringSplitOptions.RemoveEmptyEntries));
        }
    }

    /// <summary>A name and its value.</summary>
    public class NameValue<T1, T2>
    {
        public NameValue(T1 name, T2 value) { this.name = name; this.value = value; }
        public T1 name { get; set; }
        public T2 value { get; set; }
    }
}
