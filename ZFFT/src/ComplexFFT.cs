/*
 * Defines the contract for in-place complex FFTs over double arrays and two implementations of it.
 * The convenience overloads supply a zeroed imaginary array and a start index of 0, then call the
 * abstract three-argument form. CudaComplexFFT runs every transform through one cuFFT plan and one
 * device buffer, both created in its constructor. Each call narrows the input to float in a
 * temporary host buffer, copies it to the device, transforms it in place, copies it back and
 * widens it into the caller's arrays. Native resources are released by Dispose, or by the
 * finalizer if Dispose is never called.
 */
using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Cryptography;
using System.Security.Permissions;

namespace ZFFT {
    /// <summary>
    /// Base class for FFT algorithms for complex data.
    /// </summary>
    public abstract class ComplexFFT: IDisposable
    {

        /// <summary>
        /// Processes The Forward FFT.
        /// </summary>
        /// <param name="real">The array of real samples (the result is stored here)</param>
        /// <param name="imag">The array of imaginary samples (the result is stored here)</param>
        /// <param name="startIndex">The start Index.</param>
        public abstract void Forward(double[] real, double[] imag, int startIndex);

        /// <summary>
        /// Processes The Forward Fft.
        /// </summary>
        /// <param name="real">The array of real samples (the result is stored here)</param>
        public void Forward(double[] real)
        {
            // The imaginary input is all zeros, so the samples are treated as purely real. The
            // imaginary half of the result is lost when the call returns, and only the real parts
            // remain in real.
            Forward(real, new double[real.Length], 0);
        }

        /// <summary>
        /// Processes The Forward Fft.
        /// </summary>
        /// <param name="real">The array of real samples (the result is stored here)</param>
        /// <param name="imag">The array of imaginary samples (the result is stored here)</param>
        public void Forward(double[] real, double[] imag)
        {
            // Treats the whole array from index 0 as the frame.
            Forward(real, imag, 0);
        }

        /// <summary>
        /// Processes an inverse FFT to reconstruct the original frame's time-domain sequence.
        /// </summary>
        /// <param name="real">The array of real samples (the result is stored here)</param>
        /// <param name="imag">The array of imaginary samples (the result is stored here)</param>
        /// <param name="startIndex">The start Index.</param>
        public abstract void Backward(double[] real, double[] imag, int startIndex);

        /// <summary>
        /// Processes an inverse FFT.
        /// </summary>
        /// <param name="real">The array of real samples (the result is stored here)</param>
        public void Backward(double[] real)
        {
            // As with Forward(real), the imaginary part of the result is discarded.
            Backward(real, new double[real.Length], 0);
        }

        /// <summary>
        /// Processes an inverse FFT.
        /// </summary>
        /// <param name="real">The array of real samples (the result is stored here)</param>
        /// <param name="imag">The array of imaginary samples (the result is stored here)</param>
        public void Backward(double[] real, double[] imag)
        {
            Backward(real, imag, 0);
        }

        public abstract void Magnitude(double[] real);

        public abstract void Decibel(double[] real);

        public abstract void Phase(double[] real);

        #region Constructor and Destructors

        public ComplexFFT() { }

        ~ComplexFFT()
        {
            // Passing false tells derived classes that only native resources may be released here.
            Dispose(false);
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Overridable by derived classes. Releases resources, optionally 
        /// disposing of managed resources.
        /// </summary>
        /// <param name="disposing">Dispose of managed resources?</param>
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
        }

        /// <summary>
        /// Releases resources.
        /// </summary>
        public void Dispose()
        {
            // Releases everything first, then stops the finalizer from releasing the same native
            // handles a second time.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }

    public partial class NativeComplexFFT : ComplexFFT
    {
        static NativeComplexFFT()
        {
            Debug.Assert(true);
        }

        #region Data members

        private int _numSamples;
        private int wsaveLength;

        /// <summary>
        /// Released with NativeMethods.Delete (FreeHGlobal), so it must be allocated with
        /// NativeMethods.New or AllocHGlobal.
        /// </summary>
        private unsafe complex* wsave;
        #endregion

        #region Destructors
        private unsafe void FinalizeNative()
        {
            NativeMethods.Delete(wsave);
        }

        private unsafe void Destroy()
        {
            NativeMethods.Delete(wsave);
        }

        protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // Both branches free wsave. base.Dispose sits in a finally block so it still runs if
            // freeing throws.
            if (disposing)
            {
                try
                {
                    Destroy();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                try
                {
                    FinalizeNative();
                }
                finally
                {
                    base.Dispose(false);
                }
            }
        }
        #endregion
    }

    public class CudaComplexFFT : ComplexFFT
    {
        #region Data Members

        /// <summary>
        /// Transform length fixed by the plan; every call reads and writes exactly this many
        /// elements.
        /// </summary>
        private int _numSamples;
        /// <summary>
        /// cuFFT plan handle, created once and reused by every transform.
        /// </summary>
        private uint cudaHandle;
        /// <summary>
        /// Device buffer of _numSamples float2 values, used as both input and output. Each call
        /// overwrites whatever the previous call left there.
        /// </summary>
        private unsafe float2* deviceMem;
        #endregion

        #region Constructor

        /// <summary>
        /// Makes a single-batch complex-to-complex cufft plan of n points and a device buffer of n
        /// float2 values, which the transforms use in place.
        /// </summary>
        public unsafe CudaComplexFFT(int n)
        {
            // Nothing native exists yet, so a failure below must not reach the finalizer.
            GC.SuppressFinalize(this);
            _numSamples = n;
            // Single-precision complex-to-complex plan of n points with a batch of 1. A nonzero
            // cufftResult throws before any device memory exists.
            var err = NativeMethods.cufftPlan1d(out cudaHandle, n, NativeMethods.CUFFT_C2C, 1);
            if (err != 0)
                throw new CudaFFTException(err);
            void* mem;
            // Byte count is n * 8, since a float2 holds two floats; for example, n = 1024 gives
            // 8192 bytes.
            var cudaErr = NativeMethods.cudaMalloc(&mem, (uint)(n * sizeof(float2)));
            if (cudaErr != cudaError.cudaSuccess)
            {
                // The plan already exists at this point, so it is destroyed before throwing to
                // avoid leaving it behind.
                NativeMethods.cufftDestroy(cudaHandle);
                throw new CudaException(cudaErr);
            }
            deviceMem = (float2*)mem;
            // The finalizer is enabled only once both the plan and the buffer exist.
            GC.ReRegisterForFinalize(this);
        }

        #endregion

        #region Destructors
        private unsafe void FinalizeNative()
        {
            // Destroy and FinalizeNative release the same two resources, so the disposing flag
            // only selects which one is called.
            NativeMethods.cufftDestroy(cudaHandle);
            NativeMethods.cudaFree(deviceMem);
        }

        private unsafe void Destroy()
        {
            NativeMethods.cufftDestroy(cudaHandle);
            NativeMethods.cudaFree(deviceMem);
        }

        protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                try
                {
                    Destroy();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                try
                {
                    FinalizeNative();
                }
                finally
                {
                    base.Dispose(false);
                }
            }
        }
        #endregion

        #region Virtual Functions

        public override unsafe void Forward(double[] real, double[] imag, int startIndex)
        {
            int numSamples = _numSamples;
            // The frame must fit in both arrays from startIndex. For example, N = 8 and startIndex
            // = 4 need a length of at least 12.
            if (real.Length >= startIndex + numSamples && imag.Length >= startIndex + numSamples)
            {
                // A temporary unmanaged host buffer of N float2 values is allocated on each call
                // and freed at the end.
                float2* hostMem = (float2*)NativeMethods.New((uint)(numSamples * sizeof(float2)));
                for (int i = 0; i < _numSamples; ++i)
                {
                    // Values are narrowed from double to float, so the transform runs in single
                    // precision.
                    hostMem[i].x = (float)real[startIndex + i];
                    hostMem[i].y = (float)imag[startIndex + i];
                }
                NativeMethods.cudaMemcpy(deviceMem, hostMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyHostToDevice);
                // Direction -1 is the cuFFT forward transform; passing the same pointer twice
                // makes it in place.
                var err = NativeMethods.cufftExecC2C(cudaHandle, deviceMem, deviceMem, -1);
                if (err != 0)
                    throw new CudaFFTException(err);
                NativeMethods.cudaMemcpy(hostMem, deviceMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyDeviceToHost);
                for (int i = 0; i < _numSamples; ++i)
                {
                    // Dividing by N scales the forward result by 1/N. For example, a constant
                    // input of 1 with N = 4 gives 1 in bin 0 instead of 4.
                    real[startIndex + i] = (double)hostMem[i].x / (double)numSamples;
                    imag[startIndex + i] = (double)hostMem[i].y / (double)_numSamples;
                }
                NativeMethods.Delete(hostMem);
            }
            else
                throw new ArgumentException("Out of bounds.");
        }

        public override unsafe void Backward(double[] real, double[] imag, int startIndex)
        {
            int numSamples = _numSamples;
            if (real.Length >= startIndex + numSamples && imag.Length >= startIndex + numSamples)
            {
                float2* hostMem = (float2*)NativeMethods.New((uint)(numSamples * sizeof(float2)));
                for (int i = 0; i < _numSamples; ++i)
                {
                    hostMem[i].x = (float)real[startIndex + i];
                    hostMem[i].y = (float)imag[startIndex + i];
                }
                NativeMethods.cudaMemcpy(deviceMem, hostMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyHostToDevice);
                // Direction +1 is the cuFFT inverse.
                var err = NativeMethods.cufftExecC2C(cudaHandle, deviceMem, deviceMem, 1);
                if (err != 0)
                    throw new CudaFFTException(err);
                NativeMethods.cudaMemcpy(hostMem, deviceMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyDeviceToHost);
                for (int i = 0; i < _numSamples; ++i)
                {
                    // No scaling is applied here, so Forward followed by Backward returns the
                    // original samples, apart from float rounding.
                    real[startIndex + i] = hostMem[i].x;
                    imag[startIndex + i] = hostMem[i].y;
                }
                NativeMethods.Delete(hostMem);
            }
            else
                throw new ArgumentException("Out of bounds.");
        }

        public override unsafe void Magnitude(double[] real)
        {
            // The array needs at least N elements. The zeroed imaginary array makes the input
            // purely real.
            int numSamples = real.Length;
            double[] imag = new double[numSamples];
            int numSamples2 = _numSamples;
            if (numSamples < numSamples2)
                throw new ArgumentException("Out of bounds.");

            float2* hostMem = (float2*)NativeMethods.New((uint)(numSamples2 * sizeof(float2)));
            for (int i = 0; i < _numSamples; ++i)
            {
                hostMem[i].x = (float)real[i];
                hostMem[i].y = (float)imag[i];
            }
            NativeMethods.cudaMemcpy(deviceMem, hostMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyHostToDevice);
            var err = NativeMethods.cufftExecC2C(cudaHandle, deviceMem, deviceMem, -1);
            if (err != 0)
                throw new CudaFFTException(err);
            NativeMethods.cudaMemcpy(hostMem, deviceMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyDeviceToHost);

            numSamples2 = _numSamples;
            int numSamples2by2 = numSamples2 / 2;
            double numSamples2d = (double)numSamples2;
            // Only the first N/2 bins are written; N = 8 fills real[0..3], and the remaining
            // elements keep their input values.
            for (int i = 0; i < numSamples2by2; ++i)
            {
                // Scaled by 1/N, the same way as Forward.
                double r = (double)hostMem[i].x / numSamples2d;
                double ii = (double)hostMem[i].y / numSamples2d;
                real[i] = Math.Sqrt(r * r + ii * ii);
            }
            NativeMethods.Delete(hostMem);
        }

        public override unsafe void Decibel(double[] real)
        {
            int numSamples = real.Length;
            double[] imag = new double[numSamples];
            int numSamples2 = _numSamples;
            if (numSamples < numSamples2)
                throw new ArgumentException("Out of bounds.");

            float2* hostMem = (float2*)NativeMethods.New((uint)(numSamples2 * sizeof(float2)));
            for (int i = 0; i < _numSamples; ++i)
            {
                hostMem[i].x = (float)real[i];
                hostMem[i].y = (float)imag[i];
            }
            NativeMethods.cudaMemcpy(deviceMem, hostMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyHostToDevice);
            var err = NativeMethods.cufftExecC2C(cudaHandle, deviceMem, deviceMem, -1);
            if (err != 0)
                throw new CudaFFTException(err);
            NativeMethods.cudaMemcpy(hostMem, deviceMem, (uint)(_numSamples * sizeof(float2)), cudaMemcpyKind.cudaMemcpyDeviceToHost);

            numSamples2 = _numSamples;
            int numSamples2by2 = numSamples2 / 2;
            double numSamples2d = (double)numSamples2;
            // Writes N/2 decibel values from the start of real.
            for (int i = 0; i < numSamples2by2; ++i)
            {
                var realSample = (double)hostMem[i].x / numSamples2d;
                var imagSample = (double)hostMem[i].y / numSamples2d;
                // Mirror bin (N - i) % N. For N = 8 and i = 1 this is bin 7; for i = 0 the modulo
                // maps back to bin 0 itself.
                float2* hostMemi = hostMem + (_numSamples - i) % _numSamples;
                var realSampleN = (double)hostMemi->x / numSamples2d;
                var imagSampleN = (double)hostMemi->y / numSamples2d;
                // Takes 20 * log10 of the square root of the summed power of bin i and its mirror.
                // For real input the two bins have equal magnitude, so the power is doubled. A bin
                // pair whose values are both 0 gives -Infinity.
                real[i] = Math.Log10(Math.Sqrt(realSampleN * realSampleN + imagSampleN * imagSampleN + (realSample * realSample + imagSample * imagSample))) * 20;
            }
            NativeMethods.Delete(hostMem);
        }

        public override void Phase(double[] real)
        {

        }

        #endregion
    }
}
