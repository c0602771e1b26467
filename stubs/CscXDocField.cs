// Stand-in for a field of the recognition engine's document model (a host program's object model
// that is not on these machines): a name and the alternatives a locator found, which a caller fills.
using System.Collections.Generic;

namespace Galtarix.Cascade.XDoc
{
    public class CscXDocAlternative
    {
        public string Text { get; set; }
        public double Confidence { get; set; }
    }

    public class CscXDocAlternatives
    {
        readonly List<CscXDocAlternative> m_Items = new List<CscXDocAlternative>();

        public int Count
        {
            get { return m_Items.Count; }
        }

        public CscXDocAlternative this[int Index]
        {
            get { return m_Items[Index]; }
        }

        public CscXDocAlternative Add(string Text, double Confidence)
        {
            CscXDocAlternative alternative = new CscXDocAlternative { Text = Text, Confidence = Confidence };
            m_Items.Add(alternative);
            return alternative;
        }
    }

    public class CscXDocField
    {
        public string Name { get; set; }
        public CscXDocAlternatives Alternatives { get; } = new CscXDocAlternatives();
    }
}
