using System;
using System.Collections.Generic;
using System.IO;

namespace BeldeNo.Net
{
    /// <summary>
    /// A SIP-C reply: the status line, one "Name: value" header a line up to the first empty line,
    /// then the body. A header the reply does not hold reads as an empty string.
    /// </summary>
    public class SipResponse
    {
        private readonly Dictionary<string, string> m_Headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public SipResponse()
        { }

        public SipResponse(string Response)
        {
            StringReader Reader = new StringReader(Response);
            // The first line is the status line, such as "SIP-C/4.0 421 Extension Required".
            Reader.ReadLine();
            string Line;
            while (!string.IsNullOrEmpty(Line = Reader.ReadLine()))
            {
                int Colon = Line.IndexOf(':');
                if (Colon > 0)
                    m_Headers.TryAdd(Line.Substring(0, Colon).Trim(), Line.Substring(Colon + 1).Trim());
            }
        }

        public string this[string Name]
        {
            get { return m_Headers.TryGetValue(Name, out string Value) ? Value : string.Empty; }
        }
    }
}
