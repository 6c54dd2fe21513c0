/*
 * Event data for one sample: x, y, pressure and timestamp as public integers. The constructor
 * copies them in unchanged, with no checking or scaling.
 */
using System;

namespace obsanor.STPadLibNet
{
    public class SignatureDataReceivedEventArgs : EventArgs
    {
        public int xPos;
        public int yPos;
        public int pressure;
        public int timestamp;

        public SignatureDataReceivedEventArgs(int nXPos, int nYPos, int nPressure, int nTimestamp)
        {
            xPos = nXPos;
            yPos = nYPos;
            pressure = nPressure;
            timestamp = nTimestamp;
        }
    }
}
