/*
 * Carries one custom mail header as a header name and value. Name is a separate label defaulting
 * to "X-FEPheader", and the parameterless constructor leaves XName and Value null.
 */
using System;

namespace SolraLix
{
    [Serializable()]
    public class eMailExtraHeaders
    {
        private string name = "X-FEPheader";
        public String Name { get { return (name); } set { name = value; } }
        public String XName { get; set; }
        public String Value { get; set; }
        public eMailExtraHeaders()
        {
        }
        public eMailExtraHeaders(string _name, string _value)
        {
            XName = _name;
            Value = _value;
        }
    }
}
