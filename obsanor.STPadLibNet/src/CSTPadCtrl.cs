namespace obsanor.STPadLibNet
{
    /// <summary>
    /// The native control object of the pad's library; only ever used through a pointer.
    /// </summary>
    internal struct CSTPadCtrl
    {
    }
}
