/*
 * Event data that carries one integer index in a public field.
 */
using System;

namespace obsanor.STPadLibNet
{
    public class DeviceDisconnectedEventArgs : EventArgs
    {
        public int index;

        public DeviceDisconnectedEventArgs(int nIndex)
        {
            index = nIndex;
        }
    }
}
