using System;

namespace CogCSharpRuntime
{
    /// <summary>
    /// A colour read from a control, made from its four floats (red, green, blue, alpha)
    /// </summary>
    public struct Colour
    {
        private float _r;
        private float _g;
        private float _b;
        private float _a;

        public Colour(float[] rgba)
        {
            _r = rgba[0];
            _g = rgba[1];
            _b = rgba[2];
            _a = rgba[3];
        }

        public float R
        {
            get { return _r; }
        }
        public float G
        {
            get { return _g; }
        }
        public float B
        {
            get { return _b; }
        }
        public float A
        {
            get { return _a; }
        }
    }
}
