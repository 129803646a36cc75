using System.CodeDom.Compiler;
using System.Diagnostics.CodeAnalysis;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Cryptography;
using System.Security.Permissions;

namespace ZFFT {
    public class FFTFactory
    {
        /// <summary>
        /// Process-wide switch; it is static, so changing it affects every caller.
        /// </summary>
        private static bool allowCuda = true;

        /// <summary>
        /// Marshalled as a one-byte bool for native callers.
        /// </summary>
        public static bool AllowCUDA { [return: MarshalAs(UnmanagedType.U1)]get { return allowCuda; } [param: MarshalAs(UnmanagedType.U1)]set { allowCuda = value; } }
    }
}
