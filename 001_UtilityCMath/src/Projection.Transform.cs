using Utility.CMath;

namespace CoordinateSystem.AutoCAD
{
    public partial class Projection
    {
        /// <summary>
        /// Projects one point from SrcCSCode to DestCSCode through the engine.
        /// </summary>
        public virtual unsafe Vector3D TransformsPointToDest(Vector3D src)
        {
            double* pin = stackalloc double[3];
            double* pout = stackalloc double[3];
            pin[0] = src.X;
            pin[1] = src.Y;
            pin[2] = src.Z;
            _check(NativeMethods.ade_projptforward(pin, pout), _src + " -> " + _dest);
            return new Vector3D(pout[0], pout[1], pout[2]);
        }

        /// <summary>
        /// The engine returns 0 on success and an error code otherwise.
        /// </summary>
        private static void _check(int errcode, string what)
        {
            if (errcode != 0)
            {
                throw new ProjectionException("projection engine error " + errcode + ": " + what, errcode);
            }
        }
    }
}
