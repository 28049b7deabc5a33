// Stand-in for the outside control IPAddressControlLib.IPAddressControl: a text box that takes an
// IPv4 address as a dotted quad. Only what 001_IPConfig uses is here.
using System;
using System.Net;
using System.Windows.Forms;

namespace IPAddressControlLib
{
    public class IPAddressControl : TextBox
    {
        public IPAddressControl()
        {
            Text = "0.0.0.0";
        }

        // The four octets in the order they are written, as IPAddress.GetAddressBytes gives them.
        public byte[] GetAddressBytes()
        {
            IPAddress address;
            if (IPAddress.TryParse(Text, out address) && Text.Split('.').Length == 4)
            {
                return address.GetAddressBytes();
            }
            return new byte[4];
        }

        // Leaving the control writes the address back as the dotted quad that it stands for.
        protected override void OnValidating(System.ComponentModel.CancelEventArgs e)
        {
            Text = new IPAddress(GetAddressBytes()).ToString();
            base.OnValidating(e);
        }
    }
}
