/*
 * Declares the CUDA runtime and cuFFT entry points used by the transforms, together with matching
 * enum values and the float2 layout. It also provides host memory helpers over
 * Marshal.AllocHGlobal.
 */
using System;
using System.Runtime.InteropServices;

namespace ZFFT
{
    public enum cudaError
    {
        /// <summary>
        /// Only success is named; any other native code still arrives as a cast value.
        /// </summary>
        cudaSuccess = 0
    }

    public enum cudaMemcpyKind
    {
        cudaMemcpyHostToHost = 0,
        cudaMemcpyHostToDevice = 1,
        cudaMemcpyDeviceToHost = 2,
        cudaMemcpyDeviceToDevice = 3
    }

    /// <summary>
    /// Sequential layout keeps x and y adjacent, so an array matches the interleaved real/imaginary
    /// pairs cuFFT expects, 8 bytes each.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct float2
    {
        public float x;
        public float y;
    }

    internal static unsafe class NativeMethods
    {
        /// <summary>
        /// Returns a pointer to a native ANSI string, which CudaException reads for its message.
        /// </summary>
        [DllImport("cudart")]
        public static extern IntPtr cudaGetErrorString(cudaError error);

        [DllImport("cudart")]
        public static extern cudaError cudaMemcpy(void* dst, void* src, uint count, cudaMemcpyKind kind);

        [DllImport("cudart")]
        public static extern cudaError cudaMalloc(void** devPtr, uint size);

        [DllImport("cudart")]
        public static extern cudaError cudaFree(void* devPtr);

        /// <summary>
        /// cufftType of a complex-to-complex single-precision transform.
        /// </summary>
        public const int CUFFT_C2C = 0x29;

        [DllImport("cufft")]
        public static extern int cufftPlan1d(out uint plan, int nx, int type, int batch);

        [DllImport("cufft")]
        public static extern int cufftDestroy(uint plan);

        [DllImport("cufft")]
        public static extern int cufftExecC2C(uint plan, float2* idata, float2* odata, int direction);

        public static void* New(uint size)
        {
            // The size is widened through long before becoming an IntPtr. AllocHGlobal does not
            // zero the memory.
            return Marshal.AllocHGlobal((IntPtr)(long)size).ToPointer();
        }

        public static void Delete(void* memory)
        {
            // Accepts only pointers obtained from New.
            Marshal.FreeHGlobal((IntPtr)memory);
        }
    }
}
