/*
 * Event data that carries an x and a y position as two public integers, both set by the
 * constructor.
 */
using System;

namespace obsanor.STPadLibNet
{
    public class DisplayScrollPosChangedEventArgs : EventArgs
    {
        public int xPos;
        public int yPos;

        public DisplayScrollPosChangedEventArgs(int nXPos, int nYPos)
        {
            xPos = nXPos;
            yPos = nYPos;
        }
    }
}
