using System;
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

        /// <summary>
        /// Set once creating a CudaComplexFFT has failed (no CUDA runtime or device), so later
        /// calls go straight to the CPU.
        /// </summary>
        private static bool cudaFailed;

        /// <summary>
        /// A transform of n samples: on the GPU when AllowCUDA is set and CUDA can be used,
        /// otherwise on the CPU.
        /// </summary>
        public static ComplexFFT CreateComplexFFT(int n)
        {
            if (allowCuda && !cudaFailed)
            {
                try
                {
                    return new CudaComplexFFT(n);
                }
                catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException || ex is BadImageFormatException || ex is CudaException || ex is CudaFFTException)
                {
                    cudaFailed = true;
                }
            }
            return new NativeComplexFFT(n);
        }
    }
}
