/*
 * Int-backed mouse button values; the Guid identifies this enum to COM.
 */
namespace BVe32XControl2
{
    using System;
    using System.Runtime.InteropServices;


    [Guid("B6EF820F-795A-4715-AA41-617134764135")]
    public enum TxMouseButton : int
    {
        mbLeft = 0,
        mbRight = 1,
        mbMiddle = 2
    }
}
