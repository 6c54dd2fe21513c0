namespace obsanor.STPadLibNet
{
    /// <summary>
    /// The native pad object of the pad's library; only its erase options are used here.
    /// </summary>
    internal struct CSTPad
    {
        internal enum eraseOption
        {
            complete,
            signature
        }
    }
}
