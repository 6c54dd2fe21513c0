/*
 * Event data that carries one integer count of points, set by the constructor.
 */
using System;

namespace obsanor.STPadLibNet
{
    public class SensorTimeoutOccuredEventArgs : EventArgs
    {
        public int pointsCount;

        public SensorTimeoutOccuredEventArgs(int nPointsCount)
        {
            pointsCount = nPointsCount;
        }
    }
}
