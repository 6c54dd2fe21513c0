/*
 * An EventArgs subclass that adds no data of its own.
 */
using System;

namespace obsanor.STPadLibNet
{
    public class SliderPositionChangedEventArgs : EventArgs
    {
    }
}
