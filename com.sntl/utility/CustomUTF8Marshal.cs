using System;
using System.Runtime.InteropServices;
using System.Text;

namespace com.sntl.utility
{
    /// <summary>
    /// Marshalling logic to support null strings.
    /// </summary>
    public class CustomUTF8Marshal
    {
        /// <summary>
        /// Convert a C# string into a pointer to a \0 terminated char* variable that we can passed to native code as an IntPtr value.
        /// Allocated memory should be freed using the public FreeHGlobal method.
        /// </summary>
        /// <param name="managedString">Managed, C# string being converted to a native, char* value.</param>
        /// <returns>Pointer to the \0 terminated UTF-8 string which has been copied into unmanaged memory.</returns>
        public static IntPtr stringToByteBuffer(string managedString)
        {
            // Null maps to a zero pointer. FreeHGlobal on IntPtr.Zero does nothing, so callers can
            // free the result unconditionally.
            if (managedString == null) {
                return IntPtr.Zero;
            }
            byte[] bytes = Encoding.UTF8.GetBytes(managedString);
            // One extra byte holds the terminator. For example, "é" is 2 UTF-8 bytes, so 3 are
            // allocated; an empty string gets 1 byte holding only the terminator.
            IntPtr nativeUtf8 = Marshal.AllocHGlobal(bytes.Length + 1);
            Marshal.Copy(bytes, 0, nativeUtf8, bytes.Length);
            Marshal.WriteByte(nativeUtf8, bytes.Length, 0);
            return nativeUtf8;
        }

        /// <summary>
        /// Convert an IntPtr string to a .NET string using the UTF-8 encoding.
        /// </summary>
        /// <param name="nativeUtf8">Integer starting address of the unmanaged string that is to be copied into managed memory.</param>
        /// <returns>Managed string copied from the \0 terminated UTF-8 string.</returns>
        public static String byteBufferToString(IntPtr nativeUtf8)
        {
            if (nativeUtf8.Equals(IntPtr.Zero))
            {
                return null;
            }

            // Length is counted in bytes, not characters. The input must be zero-terminated, and
            // an embedded zero byte ends the string early.
            int length = 0;
            while (Marshal.ReadByte(nativeUtf8, length) != 0)
                ++length;

            // An empty native string maps to String.Empty, while a zero pointer maps to null.
            if (length == 0)
            {
                return String.Empty;
            }

            byte[] buffer = new byte[length];
            Marshal.Copy(nativeUtf8, buffer, 0, buffer.Length); // copy buffer from unmanaged to managed memory.

            return Encoding.UTF8.GetString(buffer);
        }
    }
}
