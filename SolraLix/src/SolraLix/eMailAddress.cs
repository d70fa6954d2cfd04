/*
 * Carries one mail recipient as a display name and address, both set by the constructor. Name
 * defaults to "AdressItem" and is independent of them.
 */
using System;

namespace SolraLix
{
    [Serializable()]
    public class eMailAddress
    {
        private string name = "AdressItem";
        public String Name { get { return (name); } set { name = value; } }
        public String DisplayName { get; set; }
        public String Address { get; set; }

        public eMailAddress(string displayName, string address)
        {
            DisplayName = displayName;
            Address = address;
        }
    }
}
