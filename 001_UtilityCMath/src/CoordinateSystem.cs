/*
 * Wraps a native coordinate-conversion engine and some C runtime functions behind managed types.
 * Projection hands source, destination and workspace coordinate-system codes to the engine as
 * pointers to pinned UTF-16 strings. It keeps a managed copy of each code once the engine's return
 * value has gone through _check. The workspace code is read back from the engine on every get and
 * decoded by _decode. DmsValue splits decimal degrees into parts and sums them back, and
 * ProjectionException can carry an engine error code.
 */
using System;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;
using Utility.CMath;

/// <summary>
/// The first three entry points use the Cdecl convention of the C runtime library; the CoordTrans
/// ones use the default convention and take or return pointers to zero-terminated char strings.
/// </summary>
internal static class NativeMethods
{
    [DllImport("msvcr70.dll", CallingConvention = CallingConvention.Cdecl, SetLastError = true), MethodImpl(MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
    public static extern unsafe int mbtowc(char* wc, sbyte* mb, uint count);

    [DllImport("msvcr70.dll", CallingConvention = CallingConvention.Cdecl, SetLastError = true), MethodImpl(MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
    public static extern unsafe void* malloc(uint size);

    [DllImport("msvcr70.dll", CallingConvention = CallingConvention.Cdecl, SetLastError = true), MethodImpl(MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
    public static extern int iswascii(ushort c);

    [DllImport("CoordTrans.dll"), MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig), SuppressUnmanagedCodeSecurity]
    public static extern unsafe int ade_projptforward(double* pin, double* pout);

    [DllImport("CoordTrans.dll"), MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig), SuppressUnmanagedCodeSecurity]
    public static extern unsafe int ade_projsetwscode(char* code);

    [DllImport("CoordTrans.dll"), MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig), SuppressUnmanagedCodeSecurity]
    public static extern unsafe char* ade_projgetwscode();

    [DllImport("CoordTrans.dll"), MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig), SuppressUnmanagedCodeSecurity]
    public static extern unsafe int ade_projsetdest(char* code);

    [DllImport("CoordTrans.dll"), MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig), SuppressUnmanagedCodeSecurity]
    public static extern unsafe int ade_projsetsrc(char* code);
}

namespace Utility.CMath
{
    /// <summary>
    /// Parts are stored as given with no range check, so a minute of 75 is kept as 75 and Value
    /// counts it as 1.25 degrees.
    /// </summary>
    public class DmsValue
    {
        private int _iDegree;

        private int _iMinute;

        private double _dSecond;

        public int Degree
        {
            get
            {
                return _iDegree;
            }
            set
            {
                _iDegree = value;
            }
        }

        public int Minute
        {
            get
            {
                return _iMinute;
            }
            set
            {
                _iMinute = value;
            }
        }

        public double Second
        {
            get
            {
                return _dSecond;
            }
            set
            {
                _dSecond = value;
            }
        }

        public double Value
        {
            get
            {
                // Each part carries its own sign, and the setter gives all three the sign of the
                // value, so a plain sum gives the decimal degrees back: parts -30, -30 and 0 sum
                // to -30.5.
                return _iMinute / 60.0 + _iDegree + _dSecond / 3600.0;
            }
            set
            {
                // The 1E-08 nudge, away from zero, stops a value like 29.999999999 (or -29.999999999)
                // from truncating to 29 (-29) when it is meant to be 30 (-30). The cast truncates
                // toward zero, so negative inputs keep their sign on the degrees.
                int degree = (int)(value + Math.Sign(value) * 1E-08);
                _iDegree = degree;
                // For 12.7525 the degree is 12 and the fraction is 0.7525, so the minute is
                // (int)(45.15 + 1E-08) = 45 and the second is (0.7525 - 0.75) * 3600 = 9.0, up to
                // floating-point rounding.
                double fraction = value - degree;
                // The fraction keeps the sign of the value, so -30.5 gives a minute of -30 and a
                // second of 0. The same nudge guards minutes that land just under a whole number.
                int minute = (int)(fraction * 60.0 + Math.Sign(fraction) * 1E-08);
                _iMinute = minute;
                _dSecond = (fraction - minute / 60.0) * 3600.0;
            }
        }

        public DmsValue(double value)
        {
            Value = value;
        }

        public DmsValue(int Degree, int Minute, double Second)
        {
            _iDegree = Degree;
            _iMinute = Minute;
            _dSecond = Second;
        }

        /// <summary>
        /// Parsing uses the invariant culture, so seconds always read with a dot as in "30.5".
        /// int.Parse and double.Parse throw on null or malformed text before any field is set.
        /// </summary>
        public DmsValue(string Degree, string Minute, string Second)
            : this(int.Parse(Degree, CultureInfo.InvariantCulture), int.Parse(Minute, CultureInfo.InvariantCulture), double.Parse(Second, CultureInfo.InvariantCulture))
        {
        }

        /// <summary>
        /// All parts stay zero, an angle of 0.
        /// </summary>
        public DmsValue()
        {
        }
    }

    /// <summary>
    /// A plain mutable point; the parameterless constructor leaves X, Y and Z at zero.
    /// </summary>
    public class Vector3D
    {
        private double _dx;

        private double _dy;

        private double _dz;

        public double X
        {
            get
            {
                return _dx;
            }
            set
            {
                _dx = value;
            }
        }

        public double Y
        {
            get
            {
                return _dy;
            }
            set
            {
                _dy = value;
            }
        }

        public double Z
        {
            get
            {
                return _dz;
            }
            set
            {
                _dz = value;
            }
        }

        public Vector3D(double x, double y, double z)
        {
            _dx = x;
            _dy = y;
            _dz = z;
        }

        public Vector3D()
        {
        }
    }
}

namespace CoordinateSystem
{
    public class ProjectionException : ApplicationException
    {
        private string _sMessage;

        private Exception _innerException;

        private int _iErrCode;

        /// <summary>
        /// Stays 0 when a constructor without an errcode argument is used.
        /// </summary>
        public int ErrorCode
        {
            get
            {
                return _iErrCode;
            }
        }

        public ProjectionException(string message, Exception ex)
            : base(message, ex)
        {
            _sMessage = message;
            _innerException = ex;
        }

        public ProjectionException(string message, int errcode, Exception ex)
            : base(message, ex)
        {
            _sMessage = message;
            _innerException = ex;
            _iErrCode = errcode;
        }

        public ProjectionException(string message, int errcode)
            : base(message)
        {
            _sMessage = message;
            _iErrCode = errcode;
        }

        public ProjectionException(string message)
            : base(message)
        {
            _sMessage = message;
        }
    }
}

namespace CoordinateSystem.AutoCAD
{
    public partial class Projection : IProjection
    {
        /// <summary>
        /// The WorkSpaceCSCode getter overwrites this field with what the engine reports, so it
        /// holds the last code read or set.
        /// </summary>
        private string _ws;

        private string _src;

        private string _dest;

        /// <summary>
        /// _decode creates both encoders on first need and reuses them afterwards.
        /// </summary>
        private Encoding _unicodeEncoder;

        private Encoding _asciiEncoder;

        public virtual unsafe string SrcCSCode
        {
            get
            {
                return _src;
            }
            set
            {
                // fixed pins the string so the engine gets a stable pointer to its UTF-16 chars
                // for the length of the call. _src is assigned only after _check returns, so it
                // keeps its earlier value if _check throws.
                fixed (char* chr = value)
                {
                    _check(NativeMethods.ade_projsetsrc(chr), value);
                }
                _src = value;
            }
        }

        public virtual unsafe string DestCSCode
        {
            get
            {
                return _dest;
            }
            set
            {
                // Same order as SrcCSCode: the engine call, then _check with the code, then the
                // stored copy.
                fixed (char* chr = value)
                {
                    _check(NativeMethods.ade_projsetdest(chr), value);
                }
                _dest = value;
            }
        }

        public virtual unsafe string WorkSpaceCSCode
        {
            get
            {
                // The getter asks the engine for its current workspace code instead of returning
                // the last value set, so changes made on the engine side show up here.
                _ws = _decode(NativeMethods.ade_projgetwscode());
                return _ws;
            }
            set
            {
                fixed (char* chr = value)
                {
                    _check(NativeMethods.ade_projsetwscode(chr), value);
                }
                _ws = value;
            }
        }

        public Projection()
        {
        }

        /// <summary>
        /// Turns a zero-terminated char string from the engine into a managed string. The first
        /// char, tested with iswascii, decides whether the whole string is decoded as ASCII or as
        /// UTF-16.
        /// </summary>
        private unsafe string _decode(char* chr)
        {
            if (_asciiEncoder == null)
            {
                _asciiEncoder = new ASCIIEncoding();
            }
            // An empty string, whose first char is zero, counts as ASCII and yields a zero-length
            // array, so the result is an empty string.
            if (NativeMethods.iswascii(*chr) != 0)
            {
                char* end = chr;
                while (*end != 0)
                {
                    end++;
                }
                int length = (int)(end - chr);
                byte[] bytes = new byte[length];
                for (int i = 0; i < length; i++)
                {
                    // Only the low byte of each char is kept, so 'A' (0x0041) becomes the byte
                    // 0x41.
                    bytes[i] = (byte)chr[i];
                }
                return _asciiEncoder.GetString(bytes);
            }
            // Other path: the engine's chars are already two-byte (UTF-16) chars, so every byte of
            // them up to the zero char goes to the UTF-16 decoder.
            char* terminator = chr;
            while (*terminator != 0)
            {
                terminator++;
            }
            // The pointer difference, taken on bytes, is the count of bytes before the terminator.
            int count = (int)((byte*)terminator - (byte*)chr);
            byte[] utf16 = new byte[count];
            for (int i = 0; i < count; i++)
            {
                utf16[i] = ((byte*)chr)[i];
            }
            if (_unicodeEncoder == null)
            {
                _unicodeEncoder = new UnicodeEncoding();
            }
            // UnicodeEncoding reads the bytes little-endian, so the bytes 41 00 42 00 decode to
            // "AB".
            return _unicodeEncoder.GetString(utf16);
        }
    }
}

namespace CoordinateSystem
{
    /// <summary>
    /// Projection fills this contract with three coordinate-system codes and a point transform.
    /// </summary>
    internal interface IProjection
    {
        string WorkSpaceCSCode { get; set; }

        string DestCSCode { get; set; }

        string SrcCSCode { get; set; }

        Vector3D TransformsPointToDest(Vector3D src);
    }
}
