using System;
using System.Runtime.InteropServices;

namespace ZFFT
{
    /// <summary>
    /// FFTPACK-style complex pair; NativeComplexFFT keeps its twiddle table and work buffers as an
    /// array of these in native memory (wsave).
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct complex
    {
        public double re;
        public double im;
    }

    /// <summary>
    /// The CPU half: a mixed-radix FFT for any length (factors 2, 3, 5, … each get their own pass;
    /// a large prime factor costs n * p), with the same scaling and output conventions as
    /// CudaComplexFFT.
    /// </summary>
    public partial class NativeComplexFFT
    {
        private int[] factors;

        /// <summary>
        /// wsave holds the n twiddles e^(-2πik/n), then the input and the output of a transform
        /// (n each), then room for one column of the largest factor.
        /// </summary>
        public unsafe NativeComplexFFT(int n)
        {
            _numSamples = n;
            var f = new System.Collections.Generic.List<int>();
            int rest = n;
            for (int p = 2; p * p <= rest; ++p)
                while (rest % p == 0) { f.Add(p); rest /= p; }
            if (rest > 1) f.Add(rest);
            factors = f.ToArray();
            wsaveLength = 3 * n + (factors.Length > 0 ? factors[factors.Length - 1] : 1);
            wsave = (complex*)NativeMethods.New((uint)(wsaveLength * sizeof(complex)));
            for (int k = 0; k < n; ++k)
            {
                wsave[k].re = Math.Cos(2 * Math.PI * k / n);
                wsave[k].im = -Math.Sin(2 * Math.PI * k / n);
            }
        }

        /// <summary>
        /// Copies numSamples values from startIndex (imag may be null: all zero) into the input
        /// buffer, transforms it (inverse: conjugated twiddles, unscaled) and returns the output.
        /// </summary>
        private unsafe complex* Transform(double[] real, double[] imag, int startIndex, bool inverse)
        {
            int n = _numSamples;
            complex* input = wsave + n, output = wsave + 2 * n;
            double sign = inverse ? -1 : 1;
            for (int i = 0; i < n; ++i)
            {
                input[i].re = real[startIndex + i];
                input[i].im = imag == null ? 0 : sign * imag[startIndex + i];
            }
            if (n > 0)
                Pass(input, 1, output, n, 0);
            if (inverse)
                for (int i = 0; i < n; ++i)
                    output[i].im = -output[i].im;
            return output;
        }

        /// <summary>
        /// Decimation in time: the len values input[0], input[stride], … go, transformed, to
        /// output[0 … len-1]. len = p * m with p = factors[level]: the p interleaved sub-sequences
        /// are transformed into p blocks of m, then each column k of the blocks is combined by a
        /// p-point DFT with twiddles, in place.
        /// </summary>
        private unsafe void Pass(complex* input, int stride, complex* output, int len, int level)
        {
            if (len == 1)
            {
                *output = *input;
                return;
            }
            int n = _numSamples, p = factors[level], m = len / p;
            for (int r = 0; r < p; ++r)
                Pass(input + r * stride, stride * p, output + r * m, m, level + 1);

            // Each column is combined only after all sub-transforms are done, so one scratch
            // column serves every level.
            complex* t = wsave + 3 * n;
            long step = n / len;
            for (int k = 0; k < m; ++k)
            {
                for (int r = 0; r < p; ++r)
                    t[r] = output[r * m + k];
                for (int q = 0; q < p; ++q)
                {
                    // X[k + q m] = sum over r of W_len^(r (k + q m)) Y_r[k]; W_len = W_n^(n / len).
                    long w = step * (k + q * m) % n, idx = 0;
                    double sr = 0, si = 0;
                    for (int r = 0; r < p; ++r)
                    {
                        complex tw = wsave[idx];
                        sr += t[r].re * tw.re - t[r].im * tw.im;
                        si += t[r].re * tw.im + t[r].im * tw.re;
                        idx += w;
                        if (idx >= n) idx -= n;
                    }
                    output[q * m + k].re = sr;
                    output[q * m + k].im = si;
                }
            }
        }

        public override unsafe void Forward(double[] real, double[] imag, int startIndex)
        {
            int numSamples = _numSamples;
            if (real.Length < startIndex + numSamples || imag.Length < startIndex + numSamples)
                throw new ArgumentException("Out of bounds.");
            complex* x = Transform(real, imag, startIndex, false);
            // Divided by N like CudaComplexFFT: a constant 1.0 gives bin 0 = 1.0.
            for (int i = 0; i < numSamples; ++i)
            {
                real[startIndex + i] = x[i].re / numSamples;
                imag[startIndex + i] = x[i].im / numSamples;
            }
        }

        public override unsafe void Backward(double[] real, double[] imag, int startIndex)
        {
            int numSamples = _numSamples;
            if (real.Length < startIndex + numSamples || imag.Length < startIndex + numSamples)
                throw new ArgumentException("Out of bounds.");
            // Unscaled, so Forward followed by Backward gives back the original samples.
            complex* x = Transform(real, imag, startIndex, true);
            for (int i = 0; i < numSamples; ++i)
            {
                real[startIndex + i] = x[i].re;
                imag[startIndex + i] = x[i].im;
            }
        }

        /// <summary>
        /// real is taken as real input; bins 0 … N/2-1 receive |X[k]|/N, the rest keep their input.
        /// </summary>
        public override unsafe void Magnitude(double[] real)
        {
            if (real.Length < _numSamples)
                throw new ArgumentException("Out of bounds.");
            complex* x = Transform(real, null, 0, false);
            double n = _numSamples;
            for (int i = 0; i < _numSamples / 2; ++i)
                real[i] = Math.Sqrt(x[i].re * x[i].re + x[i].im * x[i].im) / n;
        }

        /// <summary>
        /// Bins 0 … N/2-1 receive 20*log10 of the root of the summed power of bins i and N-i (each
        /// scaled by 1/N).
        /// </summary>
        public override unsafe void Decibel(double[] real)
        {
            if (real.Length < _numSamples)
                throw new ArgumentException("Out of bounds.");
            complex* x = Transform(real, null, 0, false);
            int n = _numSamples;
            double nd = n;
            for (int i = 0; i < n / 2; ++i)
            {
                complex a = x[i], b = x[(n - i) % n];
                real[i] = Math.Log10(Math.Sqrt(a.re * a.re + a.im * a.im + b.re * b.re + b.im * b.im) / nd) * 20;
            }
        }

        /// <summary>
        /// Bins 0 … N/2-1 receive the phase angle of X[k] in radians (-π … π).
        /// </summary>
        public override unsafe void Phase(double[] real)
        {
            if (real.Length < _numSamples)
                throw new ArgumentException("Out of bounds.");
            complex* x = Transform(real, null, 0, false);
            for (int i = 0; i < _numSamples / 2; ++i)
                real[i] = Math.Atan2(x[i].im, x[i].re);
        }
    }
}
