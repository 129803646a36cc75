/*
 * Exception types for the CUDA paths. Each stores its numeric code in Data under "CudaErrorCode",
 * and ErrorCode reads that entry back.
 */
using System;
using System.CodeDom.Compiler;
using System.Diagnostics.CodeAnalysis;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Cryptography;
using System.Security.Permissions;

namespace ZFFT
{
    public class CudaInfo
    {

    }

    public class CudaException : Exception
    {
        private int errCode;

        public int ErrorCode
        {
            get
            {
                // The unboxing cast requires the entry to hold an int, which both the constructor
                // and the setter store.
                return (int)base.Data["CudaErrorCode"];
            }
            set
            {
                base.Data["CudaErrorCode"] = value;
            }
        }

        /// <summary>
        /// The message is the text the CUDA runtime returns for the code.
        /// </summary>
        public CudaException(cudaError cudaErrCode) : base(Marshal.PtrToStringAnsi(NativeMethods.cudaGetErrorString(cudaErrCode)))
        {
            base.Data.Add("CudaErrorCode", (int)cudaErrCode);
        }
    }

    public class CudaFFTException : Exception
    {
        private int errCode;

        public int ErrorCode
        {
            get
            {
                return (int)base.Data["CudaErrorCode"];
            }
            set
            {
                base.Data["CudaErrorCode"] = value;
            }
        }

        /// <summary>
        /// The message is fixed, so the cufftResult value is available only through ErrorCode.
        /// </summary>
        public CudaFFTException(int cudaErrCode)
         : base("An error occurred in the CUDA FFT library.")
        {
            base.Data.Add("CudaErrorCode", cudaErrCode);
        }
    }
}
