/*
 * Event data that carries one hot spot identifier in a public integer field.
 */
using System;

namespace obsanor.STPadLibNet
{
    public class SensorHotSpotPressedEventArgs : EventArgs
    {
        public int hotSpotId;

        public SensorHotSpotPressedEventArgs(int nHotSpotId)
        {
            hotSpotId = nHotSpotId;
        }
    }
}
