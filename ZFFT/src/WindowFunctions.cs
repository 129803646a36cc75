/*
 * Window coefficients for sample j of an n-sample frame, meant to multiply a frame before it is
 * transformed.
 */
using System;
using System.CodeDom.Compiler;
using System.Diagnostics.CodeAnalysis;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Security;
using System.Security.Cryptography;
using System.Security.Permissions;

namespace ZFFT {
    public class WindowFunctions
    {
        public static double Hanning(int n, int j)
        {
            // Periodic form with period n: j = 0 gives 0, and j = n/2 gives 1.
            return 0.5 - Math.Cos(j * 2 * Math.PI / n) * 0.5;
        }

        public static double Hamming(int n, int j)
        {
            // j = 0 gives 0.08 rather than 0.
            return 0.54 - Math.Cos(j * 2 * Math.PI / n) * 0.46;
        }

        public static double Blackman(int n, int j)
        {
            // j = 0 gives 0.42 - 0.5 + 0.08 = 0.
            return 0.42 - Math.Cos(j * 2 * Math.PI / n) * 0.5 + Math.Cos(j * 4 * Math.PI / n) * 0.08;
        }

        public static double BlackmanHarris(int n, int j)
        {
            // Decrementing n makes the window symmetric over j = 0..n-1; j = 0 gives about
            // 0.00006.
            n--;
            return 0.35875 - Math.Cos(j * 2 * Math.PI / n) * 0.48829 + Math.Cos(j * 4 * Math.PI / n) * 0.14128 - Math.Cos(j * (6 * Math.PI) / n) * 0.01168;
        }

        public static double Cosine(int n, int j)
        {
            return Math.Sin(j * Math.PI / (n - 1d));
        }

        public static double Lanczos(int n, int j)
        {
            // x runs from -pi to pi over j = 0..n-1; at the exact centre (odd n) x is 0 and the
            // result is the limit value 1.
            var x = (j * 2 / (double)(n - 1) - 1) * Math.PI;
            if (x == 0) return 1;
            return Math.Sin(x) / x;
        }

        public static double Bartlett(int n, int j)
        {
            // After the decrement, n = 5 becomes 4 with m = 2, so j = 2 gives 1, and j = 0 and j =
            // 4 give 0.
            n--;
            var m = n * 0.5;
            return (m - Math.Abs(j - m)) * (2.0 / n);
        }
    }
}
