/*
 * Int-backed drag mode values; the Guid identifies this enum to COM.
 */
namespace BVe32XControl2
{
    using System;
    using System.Runtime.InteropServices;


    [Guid("7EA953BB-1045-4202-B25C-A58F4FC31E4D")]
    public enum TxDragMode : int
    {
        dmManual = 0,
        dmAutomatic = 1
    }
}
