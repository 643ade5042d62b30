/*
 * Wraps one native control object from the CogRuntime library, reading its name, type and, for
 * arrays, its element type once in the constructor and keeping them for later calls. queryValue
 * reads a value of the caller's generic type by dispatching on the stored type code. Scalars come
 * straight from native getters, and colours are copied into a pinned four-float buffer. Arrays are
 * polled until the native size exceeds one, copied into a pinned byte buffer, and reinterpreted as
 * floats, ints, UInt16 values or UTF-16 text. Every read and write is gated on the owning
 * Communicator reporting availability, and Dispose or the finalizer only clears the fields.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace CogCSharpRuntime
{
    public class Control: IDisposable
    {
        /// <summary>
        /// Native handle passed to every extern call; IntPtr.Zero here is what isNull checks for.
        /// </summary>
        private IntPtr _mobject;
        private string _name;
        private Communicator _comm;
        private IOTypeCode _type;
        /// <summary>
        /// Meaningful only when _type is Array; for every other type it is kept at Unsupported.
        /// </summary>
        private IOTypeCode _elemType;

        [DllImport("CogRuntime", EntryPoint = "getFloat")]
        private extern static float getFloat(IntPtr control, ulong timeOutMS);
        /// <summary>
        /// The native bool is marshalled as a single byte rather than the default four-byte Win32
        /// BOOL.
        /// </summary>
        [DllImport("CogRuntime", EntryPoint = "getBoolean")]
        [return: MarshalAs(UnmanagedType.I1)]
        private extern static bool getBoolean(IntPtr control, ulong timeOutMS);
        /// <summary>
        /// Native code writes into a caller-supplied buffer; getColour below passes it a pinned
        /// four-float array.
        /// </summary>
        [DllImport("CogRuntime", EntryPoint = "getColour")]
        private extern static void getColour(IntPtr control, IntPtr data, ulong timeOutMS);
        [DllImport("CogRuntime", EntryPoint = "getArrayData")]
        private extern static void getArrayData(IntPtr control, IntPtr data, ulong timeOutMS);
        /// <summary>
        /// Used only by getArray, which treats a size of one or less as not ready yet.
        /// </summary>
        [DllImport("CogRuntime", EntryPoint = "getArraySize")]
        private extern static int getArraySize(IntPtr control);
        [DllImport("CogRuntime", EntryPoint = "forceUpdate")]
        private extern static void forceUpdate(IntPtr control, ulong timeOutMS);
        [DllImport("CogRuntime", EntryPoint = "setFloat")]
        private extern static void setFloat(IntPtr control, float value);
        /// <summary>
        /// Native code fills the StringBuilder, which the constructor creates with a capacity of
        /// 512.
        /// </summary>
        [DllImport("CogRuntime", EntryPoint = "getControlName")]
        private extern static void getControlName(IntPtr ctrl, [MarshalAs(UnmanagedType.LPStr)] StringBuilder name);
        [DllImport("CogRuntime", EntryPoint = "getControlType")]
        private extern static byte getControlType(IntPtr control);
        [DllImport("CogRuntime", EntryPoint = "getControlElementType")]
        private extern static byte getControlElementType(IntPtr control);

        

        public IOTypeCode Type
        {
            get { return _type; }
            set { _type = value; }
        }
        /// <summary>
        /// Reads Unsupported for any non-array control, and the setter stores Unsupported unless
        /// Type is already Array, so set Type first when changing both.
        /// </summary>
        public IOTypeCode ElementType
        {
            get {
                if (_type == IOTypeCode.Array)
                {
                    return _elemType;
                }
                else {
                    return IOTypeCode.Unsupported;
                }
            }
            set {
                if (_type == IOTypeCode.Array)
                {
                    _elemType = value;
                }
                else {
                    _elemType = IOTypeCode.Unsupported;
                }
            }
        }

        public Control(IntPtr obj, Communicator parent)
        {
            _mobject = obj;
            // Name and types are fetched only here, so later changes on the native side are not
            // seen by this object.
            StringBuilder sb = new StringBuilder(512);
            getControlName(_mobject, sb);
            _name = sb.ToString();
            _comm = parent;
            // The byte from getControlType maps directly onto the byte-backed IOTypeCode; an
            // unknown byte still casts without error and falls through queryValue's switch.
            _type = (IOTypeCode)(getControlType(_mobject));
            Console.WriteLine("Control " + _name + " has IOTypeCode " + _type);
            if (_type == IOTypeCode.Array) {
                _elemType = (IOTypeCode)(getControlElementType(_mobject));
                Console.WriteLine("Control " + _name + " has IOTypeCode " + _type + " with element Type " + _elemType);
            }
            else {
                // Goes through the setter, which stores Unsupported because _type is not Array.
                ElementType = IOTypeCode.Unsupported;
            }
            
            
            
            
        }
        //Destructor
        ~Control()
        {
            _name = "";
            _comm = null;
            _mobject = IntPtr.Zero;
        }
        //Methods
        public bool queryValue<T>(out T value, ulong timeoutMS)
        {
            // T must be exactly the boxed result type: float for Float, bool for Boolean, Colour
            // for Color, and float[] or Colour, int[], UInt16[] or string for Float, Int32, UInt16
            // or Char arrays. Any other T makes the (T)(object) cast throw InvalidCastException.
            // When the communicator is unavailable, the method returns false with default(T).
            if (_comm.isAvailable())
            {
                switch (_type)
                {                    
                    case IOTypeCode.Float:
                        {
                            // A negative reading counts as failure: the break leads to the code
                            // below, which overwrites value with default(T) and returns false.
                            var result = getFloat(_mobject, timeoutMS);
                            value = (T)(object)result;
                            
                            if (result >= 0) {
                                return true;
                            }
                            break;
                        }
                    case IOTypeCode.Boolean:
                        {
                            // Always reported as success, because the native call gives no
                            // separate failure signal here.
                            bool result = getBoolean(_mobject, timeoutMS);
                            value = (T)(object)result;
                            return true;                            
                        }
                    case IOTypeCode.Color:
                        {

                            value = (T)(object)getColour(timeoutMS);
                            return true;
                        }
                    case IOTypeCode.Array:
                        {

                            // bRes is empty if the native size never rose above one within
                            // timeoutMS.
                            var bRes = getArray(timeoutMS);
                            switch (_elemType)
                            {
                                // Int16 and Int64 arrays are not converted and end with default(T)
                                // and false.
                                case IOTypeCode.Int16:
                                    break;
                                case IOTypeCode.Int64:
                                    break;
                                case IOTypeCode.Float:
                                    // When T's default is a Colour, at least 16 bytes (four
                                    // floats) are required, so an empty timeout result fails here.
                                    // Otherwise the whole buffer is returned as floats: 12 bytes
                                    // give a three-element float[], and an empty buffer gives an
                                    // empty array.
                                    if (default(T) is Colour)
                                    {
                                        if (bRes.Length > 15)
                                        {
                                            value = (T)(object)(new Colour(ToFloats(bRes)));
                                        }
                                        else {
                                            value = default(T);
                                            return false;
                                        }
                                    }
                                    else {
                                        value = (T)(object)(ToFloats(bRes));
                                    }
                                    return true;                                    
                                case IOTypeCode.Int32:
                                    {
                                        value = (T)(object)ToInt32(bRes);
                                        return true;
                                    }
                                case IOTypeCode.UInt16:
                                    {
                                        value = (T)(object)(ToUInt16(bRes));
                                        return true;
                                    }
                                case IOTypeCode.Char:
                                    {
                                        // Two bytes per character, so a 10-byte buffer yields a
                                        // 5-character string.
                                        value = (T)(object)(ToString(bRes));
                                        return true;
                                    }
                            }
                            break;
                        }
                            
                    // Type codes not listed, such as Double or Vector3, skip the switch and reach
                    // the same default(T) and false path below.
                    case IOTypeCode.Unsupported:
                        Console.WriteLine("Error, unsupported type code");
                        break;                                                                      
                }
            }
            value = default(T);
            return false;
        }

        public bool setValue(float value)
        {
            if ( _comm.isAvailable())
            {
                // The value is sent as a float whatever the control's stored type.
                setFloat(_mobject, value);
                return true;
            }
            return false;
        }
        public bool isNull()
        {
            return _mobject == IntPtr.Zero;
        }

        public string Name
        {
            get { return _name; }
        }
        private Colour getColour(ulong timeoutMS) {

            // Pinned so the garbage collector cannot move the array while native code writes four
            // floats into it; the handle is freed right after the call.
            float[] bRes = new float[4];
            GCHandle pinnedArray = GCHandle.Alloc(bRes, GCHandleType.Pinned);
            getColour(_mobject, pinnedArray.AddrOfPinnedObject(), timeoutMS);
            pinnedArray.Free();
            return new Colour(bRes);
        }
        private Byte[] getArray(ulong timeoutMS) {
            // Polls every millisecond until the size exceeds one or timeoutMS passes. With
            // timeoutMS 0 and a size of 1, it returns an empty array at once.
            int size = getArraySize(_mobject);
            var sw = System.Diagnostics.Stopwatch.StartNew();
            while (size <= 1) {
                if ((ulong)sw.ElapsedMilliseconds >= timeoutMS) {
                    return new Byte[0];
                }
                System.Threading.Thread.Sleep(1);
                size = getArraySize(_mobject);
            }
            // The buffer is sized from the last polled value and pinned only for the duration of
            // the native copy.
            Byte[] bRes = new Byte[size];
            GCHandle pinnedArray = GCHandle.Alloc(bRes, GCHandleType.Pinned);
            getArrayData(_mobject, pinnedArray.AddrOfPinnedObject(), timeoutMS);
            pinnedArray.Free();
            return bRes;
        }

        float[] ToFloats(Byte[] input)
        {
            // Four bytes per float in machine byte order, so 16 bytes give four floats.
            float[] output = new float[input.Length / 4];
            for (int i = 0; i < input.Length; i += 4)
            {
                output[i / 4] = BitConverter.ToSingle(input, i);
            }
            return output;
        }
        int[] ToInt32(Byte[] input)
        {
            int[] output = new int[input.Length / 4];
            for (int i = 0; i < input.Length; i += 4)
            {
                output[i / 4] = BitConverter.ToInt32(input, i);
            }
            return output;
        }
        UInt16[] ToUInt16(Byte[] input)
        {
            // Two bytes per value, so 6 bytes give three UInt16 values.
            UInt16[] output = new UInt16[input.Length / 2];
            for (int i = 0; i < input.Length; i += 2)
            {
                output[i / 2] = BitConverter.ToUInt16(input, i);
            }
            return output;
        }
        Char[] ToChar(Byte[] input)
        {
            // Each char is one UTF-16 code unit built from two bytes, not a UTF-8 decode.
            Char[] output = new Char[input.Length / 2];
            for (int i = 0; i < input.Length; i += 2)
            {
                output[i / 2] = BitConverter.ToChar(input, i);
            }
            return output;
        }
        String ToString(Byte[] input)
        {
            return new String(ToChar(input));
        }


        //IDisposable
        public void Dispose()
        {
            // Only clears fields, just like the finalizer. Afterwards isNull returns true, and
            // queryValue or setValue throw NullReferenceException on the null _comm.
            _name = "";
            _comm = null;
            _mobject = IntPtr.Zero;
        }



        /// <summary>
        /// Byte-backed so getControlType's result casts directly. Values fall into ranges bounded
        /// by PRIMITIVE_END and STRUCT_END, with scalars up to 0x1F, composite types from 0x20 to
        /// 0x4F, and Array at 0x50.
        /// </summary>
        public enum IOTypeCode : byte
        {
            Byte = 0x01,
            SByte = 0x02,
            Boolean = 0x03,
            Char = 0x04,
            Int16 = 0x05,
            Int32 = 0x06,
            Int64 = 0x07,
            UInt16 = 0x08,
            UInt32 = 0x09,
            UInt64 = 0x0A,
            Float = 0x0B,
            Double = 0x0C,
            PRIMITIVE_END = 0x1F,
            String = 0x20,
            Vector2 = 0x21,
            Vector3 = 0x22,
            Vector4 = 0x23,
            Quaternion = 0x24,
            Rect = 0x25,
            Color = 0x26,
            STRUCT_END = 0x4F,
            Array = 0x50,
            Unsupported = 0xFF
        }

    }
}
