/*
 * Static helpers that work on native engine, MFC, ATL and COM structures through raw pointers and
 * fixed byte offsets. They cover vector, plane, quaternion, matrix and frustum math, ear-by-ear
 * triangulation of a 2D contour, copy helpers for BSTR and VARIANT wrappers, and field accessors
 * for scene nodes. On CUniversalSceneNode, the setters and Mark methods set one-byte flags at
 * offsets 216, 217 and 236. UpdateIfDirty, RebuildGeometry, UpdateTransform and ConsumeChanged
 * read and clear those flags, so changes made by setters take effect only once one of those is
 * called.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace EngineLibrary
{
    internal partial class Module1
    {
        /// <summary>
        /// X is the int at offset 0 and Y the int at offset 4. The paired &gt;= and &lt;= tests
        /// amount to equality, and Y is only read once X matches. (1,2) against (1,3) returns
        /// false.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool Position2dEquals(irr.core.position2d<int>* self, irr.core.position2d<int>* other)
        {
            int y = *(int*)other;
            int x = *(int*)self;
            if (x >= y && x <= y)
            {
                int num2 = *(int*)((nint)other + 4);
                int num = *(int*)((nint)self + 4);
                return num >= num2 && num <= num2;
            }
            return false;
        }
        /// <summary>
        /// Overwrites all 16 floats in place and returns the same pointer so calls can be chained.
        /// Rows are 16 bytes apart, so offset 40 is element 10, 44 is element 11 and 56 is element
        /// 14. Example: a field of view of π/2 gives tan(π/4) = 1, so the scale is 1. An aspect
        /// ratio of 2 then gives element 0 = 0.5 and element 5 = 1. zNear 1 and zFar 101 give
        /// element 10 = 101/100 = 1.01 and element 14 = -1·101/100 = -1.01, and element 11 = 1.
        /// </summary>
        internal static unsafe irr.core.matrix4* BuildProjectionMatrixPerspectiveFovLH(irr.core.matrix4* self, float fieldOfViewRadians, float aspectRatio, float zNear, float zFar)
        {
            // num is the cotangent of half the field of view. A field of view of 0 makes the
            // tangent 0 and both scale entries infinite.
            double num = 1.0 / Math.Tan((double)fieldOfViewRadians * 0.5);
            *(float*)self = (float)(num / (double)aspectRatio);
            *(float*)((nint)self + 4) = 0f;
            *(float*)((nint)self + 8) = 0f;
            *(float*)((nint)self + 12) = 0f;
            *(float*)((nint)self + 16) = 0f;
            *(float*)((nint)self + 20) = (float)num;
            *(float*)((nint)self + 24) = 0f;
            *(float*)((nint)self + 28) = 0f;
            *(float*)((nint)self + 32) = 0f;
            *(float*)((nint)self + 36) = 0f;
            // Both depth terms divide by zFar - zNear, so equal near and far values give infinite
            // or NaN entries.
            double num2 = (double)zFar;
            *(float*)((nint)self + 40) = (float)(num2 / (num2 - (double)zNear));
            *(float*)((nint)self + 44) = 1f;
            double num3 = (double)zFar;
            double num4 = (double)zNear;
            *(float*)((nint)self + 48) = 0f;
            *(float*)((nint)self + 52) = 0f;
            *(float*)((nint)self + 56) = (float)((double)(-(double)zNear) * (double)zFar / (num3 - num4));
            *(float*)((nint)self + 60) = 0f;
            return self;
        }
        /// <summary>
        /// This is double division, so f = 0 gives positive or negative infinity rather than an
        /// exception.
        /// </summary>
        internal static double Reciprocal(double f)
        {
            return 1.0 / f;
        }
        /// <summary>
        /// True when b lies in the closed range [a - tolerance, a + tolerance]. With a = 10 and b =
        /// 12, a tolerance of 2 gives true and a tolerance of 1 gives false. A negative tolerance
        /// makes the range empty, so the result is then false.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static bool EqualsWithTolerance(int a, int b, int tolerance)
        {
            int num;
            if (a + tolerance >= b && a - tolerance <= b)
            {
                num = 1;
            }
            else
            {
                num = 0;
            }
            return (byte)num != 0;
        }
        /// <summary>
        /// Math.Sqrt returns NaN for negative input and 0 for 0.
        /// </summary>
        internal static double SquareRoot(double f)
        {
            return Math.Sqrt(f);
        }
        /// <summary>
        /// Returns a pointer into the frustum, not a copy, so writes through it change the stored
        /// matrix. The matrices sit 64 bytes apart from offset 132: the view matrix is at 132 and
        /// the projection matrix at 196.
        /// </summary>
        internal static unsafe irr.core.matrix4* GetFrustumTransform(irr.scene.SViewFrustum* self, irr.video.E_TRANSFORMATION_STATE state)
        {
            uint num = 0U;
            // Any state other than view or projection leaves num at 0, so it also yields the view
            // matrix.
            if (state != irr.video.E_TRANSFORMATION_STATE.ETS_VIEW)
            {
                if (state == irr.video.E_TRANSFORMATION_STATE.ETS_PROJECTION)
                {
                    num = 1U;
                }
            }
            else
            {
                num = 0U;
            }
            return (irr.core.matrix4*)((byte*)self + num * 64U + 132);
        }
        /// <summary>
        /// Copies the normal into the first three floats and sets the fourth to -(point · normal),
        /// so every point p on the plane satisfies normal·p + d = 0. Example: point (0,5,0) with
        /// normal (0,1,0) gives d = -5. The normal is stored as given and is not normalized.
        /// </summary>
        internal static unsafe void SetPlane(irr.core.plane3df* self, irr.core.vector3df* point, irr.core.vector3df* nvector)
        {
            *(float*)self = *(float*)nvector;
            *(float*)((nint)self + 4) = *(float*)((nint)nvector + 4);
            // Z is kept in num because the distance sum reuses it, while X and Y are read back
            // from self after being copied.
            float num = *(float*)((nint)nvector + 8);
            *(float*)((nint)self + 8) = num;
            *(float*)((nint)self + 12) = -(float)((double)(*(float*)((nint)point + 4)) * (double)(*(float*)((nint)self + 4))
                + (double)(*(float*)point) * (double)(*(float*)self)
                + (double)(*(float*)((nint)point + 8)) * (double)num);
        }
        /// <summary>
        /// The square root is rounded to float before the division. f = 4 gives 0.5, f = 0 gives
        /// infinity and negative f gives NaN.
        /// </summary>
        internal static float ReciprocalSquareRoot(float f)
        {
            return (float)(1.0 / (float)Math.Sqrt((double)f));
        }
        /// <summary>
        /// The products are summed in double and rounded to float once at the end. For example,
        /// (1,2,2) gives 9. Since no square root is taken, the result suits length comparisons.
        /// </summary>
        internal static unsafe float GetLengthSquared(irr.core.vector3df* self)
        {
            double num = *(float*)((nint)self + 4);
            double value = *(float*)self;
            double num2 = *(float*)((nint)self + 8);
            return (float)(value * value + num * num + num2 * num2);
        }
        /// <summary>
        /// Builds six planes from a matrix whose rows are 16 bytes apart. Each plane is stored as
        /// normal X, Y, Z and then distance, 16 bytes apart, from offset 12 to 104. Most planes add
        /// or subtract the matrix's fourth column (elements 3, 7, 11, 15) and its first, second or
        /// third column; the plane at offset 28 takes third-column values directly. Every plane is
        /// then scaled by minus the reciprocal of its normal's length, and eyp is called last.
        /// </summary>
        internal static unsafe void SetFrustumFrom(irr.scene.SViewFrustum* self, irr.core.matrix4* mat)
        {
            // num places the four planes built from the first and second columns at offsets 44,
            // 60, 76 and 92, after the planes at 12 and 28. Offset 44 holds column 4 + column 1
            // and 60 holds column 4 − column 1; 76 holds column 4 + column 2 and 92 holds column 4
            // − column 2.
            ulong num = 44UL;
            *(float*)((nint)self + (nint)num) = (float)((double)(*(float*)mat) + (double)(*(float*)((nint)mat + 12)));
            *(float*)((nint)self + 4L + (nint)num) = (float)((double)(*(float*)((nint)mat + 28)) + (double)(*(float*)((nint)mat + 16)));
            *(float*)((nint)self + 8L + (nint)num) = (float)((double)(*(float*)((nint)mat + 44)) + (double)(*(float*)((nint)mat + 32)));
            *(float*)((nint)self + 12L + (nint)num) = (float)((double)(*(float*)((nint)mat + 60)) + (double)(*(float*)((nint)mat + 48)));
            *(float*)((nint)self + 16L + (nint)num) = (float)((double)(*(float*)((nint)mat + 12)) - (double)(*(float*)mat));
            *(float*)((nint)self + 20L + (nint)num) = (float)((double)(*(float*)((nint)mat + 28)) - (double)(*(float*)((nint)mat + 16)));
            *(float*)((nint)self + 24L + (nint)num) = (float)((double)(*(float*)((nint)mat + 44)) - (double)(*(float*)((nint)mat + 32)));
            *(float*)((nint)self + 28L + (nint)num) = (float)((double)(*(float*)((nint)mat + 60)) - (double)(*(float*)((nint)mat + 48)));
            *(float*)((nint)self + 48L + (nint)num) = (float)((double)(*(float*)((nint)mat + 12)) - (double)(*(float*)((nint)mat + 4)));
            *(float*)((nint)self + 52L + (nint)num) = (float)((double)(*(float*)((nint)mat + 28)) - (double)(*(float*)((nint)mat + 20)));
            *(float*)((nint)self + 56L + (nint)num) = (float)((double)(*(float*)((nint)mat + 44)) - (double)(*(float*)((nint)mat + 36)));
            *(float*)((nint)self + 60L + (nint)num) = (float)((double)(*(float*)((nint)mat + 60)) - (double)(*(float*)((nint)mat + 52)));
            *(float*)((nint)self + 32L + (nint)num) = (float)((double)(*(float*)((nint)mat + 4)) + (double)(*(float*)((nint)mat + 12)));
            *(float*)((nint)self + 36L + (nint)num) = (float)((double)(*(float*)((nint)mat + 28)) + (double)(*(float*)((nint)mat + 20)));
            *(float*)((nint)self + 40L + (nint)num) = (float)((double)(*(float*)((nint)mat + 44)) + (double)(*(float*)((nint)mat + 36)));
            *(float*)((nint)self + 44L + (nint)num) = (float)((double)(*(float*)((nint)mat + 60)) + (double)(*(float*)((nint)mat + 52)));
            *(float*)((nint)self + 12) = (float)((double)(*(float*)((nint)mat + 12)) - (double)(*(float*)((nint)mat + 8)));
            *(float*)((nint)self + 16) = (float)((double)(*(float*)((nint)mat + 28)) - (double)(*(float*)((nint)mat + 24)));
            // ptr points at the third float of the first plane (offset 20). The loop therefore
            // reaches the normal's X and Y at -8 and -4, and its Z and the distance at 0 and +4.
            irr.scene.SViewFrustum* ptr = (irr.scene.SViewFrustum*)((nint)self + 20);
            *(float*)((nint)self + 20) = (float)((double)(*(float*)((nint)mat + 44)) - (double)(*(float*)((nint)mat + 40)));
            *(float*)((nint)self + 24) = (float)((double)(*(float*)((nint)mat + 60)) - (double)(*(float*)((nint)mat + 56)));
            *(float*)((nint)self + 28) = *(float*)((nint)mat + 8);
            *(float*)((nint)self + 32) = *(float*)((nint)mat + 24);
            *(float*)((nint)self + 36) = *ces(mat, 10U);
            *(float*)((nint)self + 40) = *ces(mat, 14U);
            // Six passes that each advance 16 bytes cover the planes at 12, 28, 44, 60, 76 and 92.
            irr.scene.SViewFrustum* ptr2 = ptr;
            uint num2 = 6U;
            do
            {
                irr.scene.SViewFrustum* p = (irr.scene.SViewFrustum*)((nint)ptr2 + (nint)(-8));
                float num3 = GetLengthSquared((irr.core.vector3df*)p);
                // The factor is negative, so each plane is both normalized and flipped. For
                // example, normal (0,0,2) with distance 4 becomes (0,0,-1) with distance -2. A
                // zero-length normal makes the factor infinite, and the components become infinite
                // or NaN.
                float num4 = (float)(-1.0 / (float)Math.Sqrt((double)num3));
                *(float*)p = (float)((double)(*(float*)p) * (double)num4);
                *(float*)((nint)ptr2 + (nint)(-4)) = (float)((double)num4 * (double)(*(float*)((nint)ptr2 + (nint)(-4))));
                *(float*)ptr2 = (float)((double)num4 * (double)(*(float*)ptr2));
                *(float*)((nint)ptr2 + (nint)4) = (float)((double)(*(float*)((nint)ptr2 + (nint)4)) * (double)num4);
                ptr2 = (irr.scene.SViewFrustum*)((nint)ptr2 + 16);
                num2 -= 1U;
            } while (num2 > 0U);
            // eyp runs only after all six planes have been normalized.
            eyp(self);
        }
        internal static unsafe void SetDefinitelyIdentityMatrix(irr.core.matrix4* self, [MarshalAs(UnmanagedType.U1)] bool isDefinitelyIdentityMatrix)
        {
        }
        /// <summary>
        /// The quaternion is X, Y, Z, W at offsets 0, 4, 8, 12. The rotation goes into elements
        /// 0–2, 4–6 and 8–10, for example element 0 = 1 − 2Y² − 2Z² and element 4 = 2XY + 2ZW.
        /// Elements 3, 7, 11, 12, 13 and 14 are zeroed and element 15 is set to 1, so the whole
        /// matrix is overwritten. The identity quaternion (0,0,0,1) yields the identity matrix. The
        /// formula is a pure rotation only for a unit quaternion; otherwise the result also scales.
        /// </summary>
        internal static unsafe void QuaternionGetMatrix(irr.core.quaternion* self, irr.core.matrix4* dest)
        {
            *(float*)dest = (float)(1.0 - (double)(*(float*)((nint)self + 4)) * 2.0 * (double)(*(float*)((nint)self + 4)) - (double)(*(float*)((nint)self + 8)) * 2.0 * (double)(*(float*)((nint)self + 8)));
            *(float*)((nint)dest + 16) = (float)((double)(*(float*)((nint)self + 8)) * 2.0 * (double)(*(float*)((nint)self + 12))
                + (double)(*(float*)self) * 2.0 * (double)(*(float*)((nint)self + 4)));
            *(float*)((nint)dest + 32) = (float)((double)(*(float*)self) * 2.0 * (double)(*(float*)((nint)self + 8)) - (double)(*(float*)((nint)self + 4)) * 2.0 * (double)(*(float*)((nint)self + 12)));
            *(float*)((nint)dest + 4) = (float)((double)(*(float*)self) * 2.0 * (double)(*(float*)((nint)self + 4)) - (double)(*(float*)((nint)self + 8)) * 2.0 * (double)(*(float*)((nint)self + 12)));
            *(float*)((nint)dest + 20) = (float)(1.0 - (double)(*(float*)self) * 2.0 * (double)(*(float*)self) - (double)(*(float*)((nint)self + 8)) * 2.0 * (double)(*(float*)((nint)self + 8)));
            *(float*)((nint)dest + 36) = (float)((double)(*(float*)((nint)self + 8)) * 2.0 * (double)(*(float*)((nint)self + 4))
                + (double)(*(float*)self) * 2.0 * (double)(*(float*)((nint)self + 12)));
            *(float*)((nint)dest + 8) = (float)((double)(*(float*)self) * 2.0 * (double)(*(float*)((nint)self + 8))
                + (double)(*(float*)((nint)self + 4)) * 2.0 * (double)(*(float*)((nint)self + 12)));
            *(float*)((nint)dest + 24) = (float)((double)(*(float*)((nint)self + 8)) * 2.0 * (double)(*(float*)((nint)self + 4)) - (double)(*(float*)self) * 2.0 * (double)(*(float*)((nint)self + 12)));
            *(float*)((nint)dest + 40) = (float)(1.0 - (double)(*(float*)self) * 2.0 * (double)(*(float*)self) - (double)(*(float*)((nint)self + 4)) * 2.0 * (double)(*(float*)((nint)self + 4)));
            *(float*)((nint)dest + 12) = 0f;
            *(float*)((nint)dest + 28) = 0f;
            *(float*)((nint)dest + 44) = 0f;
            *(float*)((nint)dest + 60) = 1f;
            *(float*)((nint)dest + 56) = 0f;
            *(float*)((nint)dest + 52) = 0f;
            *(float*)((nint)dest + 48) = 0f;
        }
        /// <summary>
        /// Sets W = cos(angle/2) and XYZ = axis·sin(angle/2), with the angle in radians as Math.Sin
        /// expects. The axis is not normalized here, so only a unit axis gives a unit quaternion.
        /// Example: angle π with axis (0,1,0) gives (0,1,0,≈0).
        /// </summary>
        internal static unsafe irr.core.quaternion* QuaternionFromAngleAxis(irr.core.quaternion* self, float angle, irr.core.vector3df* axis)
        {
            float num = angle * 0.5f;
            float num2 = (float)Math.Sin((double)num);
            *(float*)((nint)self + 12) = (float)Math.Cos((double)num);
            *(float*)self = (float)((double)(*(float*)axis) * (double)num2);
            *(float*)((nint)self + 4) = (float)((double)(*(float*)((nint)axis + 4)) * (double)num2);
            *(float*)((nint)self + 8) = (float)((double)(*(float*)((nint)axis + 8)) * (double)num2);
            return self;
        }
        /// <summary>
        /// Copies all four floats and returns self for chaining.
        /// </summary>
        internal static unsafe irr.core.quaternion* QuaternionAssign(irr.core.quaternion* self, irr.core.quaternion* other)
        {
            *(float*)self = *(float*)other;
            *(float*)((nint)self + 4) = *(float*)((nint)other + 4);
            *(float*)((nint)self + 8) = *(float*)((nint)other + 8);
            *(float*)((nint)self + 12) = *(float*)((nint)other + 12);
            return self;
        }
        /// <summary>
        /// Rounds toward negative infinity, so -1.5 gives -2.
        /// </summary>
        internal static float floorf(float _X)
        {
            return (float)Math.Floor((double)_X);
        }
        /// <summary>
        /// Halves round upward: 2.5 gives 3, -2.5 gives -2 and -2.6 gives -3.
        /// </summary>
        internal static float RoundFloat(float x)
        {
            return (float)Math.Floor((double)(x + 0.5f));
        }
        /// <summary>
        /// Sets (0,0,0,1), the rotation that changes nothing, and returns self.
        /// </summary>
        internal static unsafe irr.core.quaternion* QuaternionIdentity(irr.core.quaternion* self)
        {
            *(float*)self = 0f;
            *(float*)((nint)self + 4) = 0f;
            *(float*)((nint)self + 8) = 0f;
            *(float*)((nint)self + 12) = 1f;
            return self;
        }
        /// <summary>
        /// Only the pointer is stored at offset 20; the list itself is not copied.
        /// </summary>
        internal static unsafe void SetLoggingList(ELDENIA.Arena.UI.Visualization.StreamConversions.CStreamFileSystem* self, CStringList* logging_list)
        {
            *(CStringList**)((nint)self + 20) = logging_list;
        }
        /// <summary>
        /// Zeroes the ints at offsets 0, 4, 8 and 12. The writes to 4 and 8 repeat, and since every
        /// write stores 0 their order does not matter.
        /// </summary>
        internal static unsafe CTextureHolder* TextureHolderConstruct(CTextureHolder* self)
        {
            *(int*)((nint)self + 4) = 0;
            *(int*)((nint)self + 4 + 4) = 0;
            *(int*)self = 0;
            *(int*)((nint)self + 4) = 0;
            *(int*)((nint)self + 4 + 4) = 0;
            *(int*)((nint)self + 12) = 0;
            return self;
        }
        /// <summary>
        /// Swaps the second and third axes: engine X = mv.X, engine Y = mv.Z and engine Z = mv.Y,
        /// each cast to float. For example, (1,2,3) becomes (1,3,2). If either argument is null, nv
        /// is left untouched and nothing is thrown.
        /// </summary>
        internal static unsafe void ToEngineVector(ELDENIA.Arena3D.Design.Vector mv, irr.core.vector3df* nv)
        {
            if (nv != null && (object)mv != null)
            {
                *(float*)nv = (float)mv.X;
                *(float*)((nint)nv + 4) = (float)mv.Z;
                *(float*)((nint)nv + 8) = (float)mv.Y;
            }
        }
        /// <summary>
        /// The box holds its minimum corner at offset 0 and its maximum at offset 12, and the
        /// extent is maximum minus minimum. For example, min (0,0,0) and max (2,3,4) give (2,3,4).
        /// The result is written into b, which is also returned.
        /// </summary>
        internal static unsafe irr.core.vector3df* GetBoxExtent(irr.core.aabbox3df* self, irr.core.vector3df* b)
        {
            *(float*)b = (float)((double)(*(float*)((nint)self + 12)) - (double)(*(float*)self));
            *(float*)((nint)b + 4) = (float)((double)(*(float*)((nint)self + 12 + 4)) - (double)(*(float*)((nint)self + 4)));
            *(float*)((nint)b + 8) = (float)((double)(*(float*)((nint)self + 12 + 8)) - (double)(*(float*)((nint)self + 8)));
            return b;
        }
        /// <summary>
        /// Copies both corners as given without reordering them, so an upper-left corner that lies
        /// past the lower-right one is kept as is.
        /// </summary>
        internal static unsafe irr.core.rect<int>* RectConstruct(irr.core.rect<int>* self, irr.core.position2d<int>* upperLeft, irr.core.position2d<int>* lowerRight)
        {
            *(int*)self = *(int*)upperLeft;
            *(int*)((nint)self + 4) = *(int*)((nint)upperLeft + 4);
            *(int*)((nint)self + 8) = *(int*)lowerRight;
            *(int*)((nint)self + 8 + 4) = *(int*)((nint)lowerRight + 4);
            return self;
        }
        /// <summary>
        /// Copies both ints bit for bit with no range check.
        /// </summary>
        internal static unsafe irr.core.dimension2du* DimensionAssign(irr.core.dimension2du* self, irr.core.dimension2di* other)
        {
            *(int*)self = *(int*)other;
            *(int*)((nint)self + 4) = *(int*)((nint)other + 4);
            return self;
        }
        /// <summary>
        /// self is not read. The string lives 8 bytes into the list node that position points to. A
        /// null position goes to AfxThrowInvalidArgException, which throws in MFC, so the return is
        /// not reached.
        /// </summary>
        internal static unsafe ATL.CString* StringListGetAt(CStringList* self, __POSITION* position)
        {
            if (position == null)
            {
                AfxThrowInvalidArgException();
            }
            return (ATL.CString*)((nint)position + 8);
        }
        /// <summary>
        /// The element count is read from the int at offset 12.
        /// </summary>
        internal static unsafe int StringListGetCount(CStringList* self)
        {
            return *(int*)((nint)self + 12);
        }
        internal static unsafe void FreeMemory(void* p)
        {
            delete(p);
        }
        /// <summary>
        /// Pair each block with FreeMemory.
        /// </summary>
        internal static unsafe void* AllocateMemory(uint nSize)
        {
            return @new(nSize);
        }
        internal static unsafe ATL.IAtlStringMgr* GetStringManager()
        {
            return AfxGetStringManager();
        }
        /// <summary>
        /// The copy itself is done by __ExceptionPtrCopy; self is returned for chaining.
        /// </summary>
        [SpecialName]
        internal static unsafe std._Exception_ptr* ExceptionPtrAssign(std._Exception_ptr* self, std._Exception_ptr* _Rhs)
        {
            __ExceptionPtrCopy((void*)self, (void*)_Rhs);
            return self;
        }
        /// <summary>
        /// The name at offset 4 is handled by ceg. Then three floats at offset 20 and four at
        /// offset 32 are copied by value.
        /// </summary>
        internal static unsafe irr.scene.SMD3QuaternionTag* QuaternionTagAssign(irr.scene.SMD3QuaternionTag* self, irr.scene.SMD3QuaternionTag* copyMe)
        {
            ceg((irr.core.stringc*)((nint)self + 4), (irr.core.stringc*)((nint)copyMe + 4));
            *(float*)((nint)self + (nint)20) = *(float*)((nint)copyMe + (nint)20);
            *(float*)((nint)self + (nint)20 + 4) = *(float*)((nint)copyMe + (nint)20 + 4);
            *(float*)((nint)self + (nint)20 + 8) = *(float*)((nint)copyMe + (nint)20 + 8);
            *(float*)((nint)self + (nint)32) = *(float*)((nint)copyMe + (nint)32);
            *(float*)((nint)self + (nint)32 + 4) = *(float*)((nint)copyMe + (nint)32 + 4);
            *(float*)((nint)self + (nint)32 + 8) = *(float*)((nint)copyMe + (nint)32 + 8);
            *(float*)((nint)self + (nint)32 + 12) = *(float*)((nint)copyMe + (nint)32 + 12);
            return self;
        }
        /// <summary>
        /// Only the array at offset 4 is passed to fcg; the first four bytes of self are not
        /// touched.
        /// </summary>
        internal static unsafe irr.scene.SMD3QuaternionTagList* QuaternionTagListAssign(irr.scene.SMD3QuaternionTagList* self, irr.scene.SMD3QuaternionTagList* copyMe)
        {
            fcg((irr.core.array<irr.scene.SMD3QuaternionTag>*)((nint)self + 4), (irr.core.array<irr.scene.SMD3QuaternionTag>*)((nint)copyMe + 4));
            return self;
        }
        /// <summary>
        /// The BSTR pointer occupies the first four bytes and is read as an int. A null source
        /// yields null. Otherwise a new string with the same byte length is made with
        /// SysAllocStringByteLen, using the length from SysStringByteLen.
        /// </summary>
        [SpecialName]
        internal static unsafe ATL.CComBSTR* ComBstrAssign(ATL.CComBSTR* self, ATL.CComBSTR* src)
        {
            char* ptr;
            uint num = (uint)(*(int*)src);
            if (num == 0U)
            {
                ptr = null;
            }
            else
            {
                ptr = SysAllocStringByteLen(*(int*)src, SysStringByteLen(num));
            }
            *(char**)self = ptr;
            // Testing the source as well as ptr tells "copied a null string" apart from
            // "allocation returned null"; eie is called only in the second case.
            if (*(int*)src != 0)
            {
                if ((nint)ptr == 0)
                {
                    eie(-2147024882);
                }
            }
            return self;
        }
        /// <summary>
        /// Returns a new allocation owned by the caller, which must free it with SysFreeString, or
        /// null when self holds no string. self is left unchanged.
        /// </summary>
        internal static unsafe char* ComBstrCopy(ATL.CComBSTR* self)
        {
            uint num = (uint)(*(int*)self);
            if (num == 0U)
            {
                return null;
            }

            return SysAllocStringByteLen(*(int*)self, SysStringByteLen(num));
        }
        /// <summary>
        /// True only for a null pointer; an allocated zero-length string counts as not null.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool ComBstrIsNull(ATL.CComBSTR* self)
        {
            return *(int*)self == 0;
        }
        /// <summary>
        /// The type tag (first short) is zeroed before VariantCopy. If the copy fails, the variant
        /// gets type code 10 and the failing HRESULT at offset 8, then eie is called with that
        /// code.
        /// </summary>
        [SpecialName]
        internal static unsafe ATL.CComVariant* ComVariantAssign(ATL.CComVariant* self, ATL.CComVariant* varSrc)
        {
            *(short*)self = 0;
            int num = VariantCopy((tagVARIANT*)self, (tagVARIANT*)varSrc);
            bool hasError = num < 0;
            if (hasError)
            {
                *(short*)self = 10;
                *(int*)((nint)self + 8) = num;
                eie(num);
            }
            return self;
        }
        /// <summary>
        /// Returns VariantCopy's HRESULT as is. Unlike the neighbouring methods, it does not reset
        /// the tag, mark errors or call eie, so the caller must check the result.
        /// </summary>
        internal static unsafe int ComVariantCopy(ATL.CComVariant* self, tagVARIANT* pSrc)
        {
            return VariantCopy((tagVARIANT*)self, pSrc);
        }
        /// <summary>
        /// Has the same failure handling as ComVariantAssign, but the type tag is not reset
        /// beforehand and nothing is returned.
        /// </summary>
        internal static unsafe void ComVariantInternalCopy(ATL.CComVariant* self, tagVARIANT* pSrc)
        {
            int num = VariantCopy((tagVARIANT*)self, pSrc);
            bool hasError = num < 0;
            if (hasError)
            {
                *(short*)self = 10;
                *(int*)((nint)self + 8) = num;
                eie(num);
            }
        }
        /// <summary>
        /// The span is a single 64-bit value, copied whole.
        /// </summary>
        [SpecialName]
        internal static unsafe ATL.CFileTimeSpan* FileTimeSpanAssign(ATL.CFileTimeSpan* self, ATL.CFileTimeSpan* span)
        {
            *(long*)self = *(long*)span;
            return self;
        }
        internal static int _AfxInitManaged()
        {
            return 0;
        }
        [SpecialName]
        internal static unsafe CArchive* ArchiveAssign(CArchive* self, CArchive* arSrc)
        {
            fml((ATL.CString*)((nint)self + 20));
            return self;
        }
        [SpecialName]
        internal static unsafe CDumpContext* DumpContextAssign(CDumpContext* self, CDumpContext* dcSrc)
        {
            return self;
        }
        /// <summary>
        /// Copies the first int of the parent into the iterator. A null parent leaves the
        /// iterator's field unchanged.
        /// </summary>
        internal static unsafe void IteratorAdopt(std._Iterator_base12* self, std._Container_base12* _Parent)
        {
            if (_Parent != null)
            {
                *(int*)self = *(int*)_Parent;
            }
        }
        [SpecialName]
        internal static unsafe std._Container_base0* ContainerAssign(std._Container_base0* self, std._Container_base0* b)
        {
            return self;
        }
        internal static unsafe void* AllocatorAllocate(irr.core.irrAllocator<irr.scene.SMD3QuaternionTag>* self, uint cnt)
        {
            return @new(cnt);
        }
        internal static unsafe void AllocatorDeallocate(irr.core.irrAllocator<irr.scene.SMD3QuaternionTag>* self, void* ptr)
        {
            delete(ptr);
        }
        /// <summary>
        /// A null ptr does nothing. Otherwise fab is called with ptr and e. flag becomes true only
        /// after fab returns, so if fab throws, the finally block runs the two-argument delete on
        /// the same address and the exception then propagates.
        /// </summary>
        internal static unsafe void AllocatorConstruct(irr.core.irrAllocator<irr.scene.SMD3QuaternionTag>* self, irr.scene.SMD3QuaternionTag* ptr, irr.scene.SMD3QuaternionTag* e)
        {
            irr.scene.SMD3QuaternionTag* ptr2 = ptr;
            bool flag = false;
            try
            {
                if (ptr == null)
                {
                    flag = true;
                }
                else
                {
                    fab(ptr, e);
                    flag = true;
                }
            }
            finally
            {
                if (!flag)
                {
                    delete((void*)ptr2, (void*)ptr);
                }
            }
        }
        /// <summary>
        /// cda handles the part shared with S3DVertex. The two floats at offset 36 are then copied
        /// directly.
        /// </summary>
        [SpecialName]
        internal static unsafe irr.video.S3DVertex2TCoords* Vertex2TCoordsAssign(irr.video.S3DVertex2TCoords* self, irr.video.S3DVertex2TCoords* b)
        {
            cda((irr.video.S3DVertex*)self, (irr.video.S3DVertex*)b);
            *(float*)((nint)self + (nint)36) = *(float*)((nint)b + 36);
            *(float*)((nint)self + (nint)36 + 4) = *(float*)((nint)b + 36 + 4);
            return self;
        }
        /// <summary>
        /// After cda copies the shared S3DVertex part, two three-float vectors at offsets 36 and 48
        /// are copied.
        /// </summary>
        [SpecialName]
        internal static unsafe irr.video.S3DVertexTangents* VertexTangentsAssign(irr.video.S3DVertexTangents* self, irr.video.S3DVertexTangents* b)
        {
            cda((irr.video.S3DVertex*)self, (irr.video.S3DVertex*)b);
            *(float*)((nint)self + (nint)36) = *(float*)((nint)b + 36);
            *(float*)((nint)self + (nint)36 + 4) = *(float*)((nint)b + 36 + 4);
            *(float*)((nint)self + (nint)36 + 8) = *(float*)((nint)b + 36 + 8);
            *(float*)((nint)self + (nint)48) = *(float*)((nint)b + 48);
            *(float*)((nint)self + (nint)48 + 4) = *(float*)((nint)b + 48 + 4);
            *(float*)((nint)self + (nint)48 + 8) = *(float*)((nint)b + 48 + 8);
            return self;
        }
        internal static unsafe void DestroyFileSystem(irr.io.IFileSystem* self)
        {
        }
        /// <summary>
        /// Takes the 2D cross product for each edge, B→C, C→A and A→B, against P. All three ≥ 0
        /// means P is inside or on an edge, which holds only when A, B, C run counterclockwise with
        /// y up. Example: A(0,0), B(1,0), C(0,1) and P(0.25,0.25) give 0.5, 0.25 and 0.25, so the
        /// result is true.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static bool IsInsideTriangle(float Ax, float Ay, float Bx, float By, float Cx, float Cy, float Px, float Py)
        {
            return (float)((double)(float)(Cx - Bx) * (double)(float)(Py - By) - (double)(float)(Px - Bx) * (double)(float)(Cy - By)) >= 0f
                && (float)((double)(float)(Ax - Cx) * (double)(float)(Py - Cy) - (double)(float)(Ay - Cy) * (double)(float)(Px - Cx)) >= 0f
                && (float)((double)(float)(Bx - Ax) * (double)(float)(Py - Ay) - (double)(float)(By - Ay) * (double)(float)(Px - Ax)) >= 0f;
        }
        /// <summary>
        /// Cuts triangles off the contour one at a time, appending each as three points to result.
        /// The working buffer holds contour indices and is released with delete on every exit after
        /// it is allocated.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool TriangulateContour(irr.core.array<irr.core.vector2d<int>>* contour, irr.core.array<irr.core.vector2d<int>>* result)
        {
            // The point count is read from offset 8. Fewer than 3 points returns false without
            // touching result.
            int num = *(int*)((nint)contour + (nint)8);
            if (num < 3)
            {
                return false;
            }
            int num2;
            // n·4 bytes would overflow int above 1073741823, so -1 is passed to fme instead of a
            // wrapped small size.
            if ((uint)num <= 1073741823U)
            {
                num2 = num << 2;
            }
            else
            {
                num2 = -1;
            }
            int num3 = 0;
            int* array = (int*)fme((uint)num2);
            // When fex returns a positive value, the index order is 0..n-1. Zero or a negative
            // value reverses it, so 4 points give 3, 2, 1, 0.
            if (fex(contour) > 0.0)
            {
                num3 = 0;
                if (0 < num)
                {
                    do
                    {
                        array[num3] = num3;
                        num3++;
                    }
                    while (num3 < num);
                }
            }
            else
            {
                int num4 = 0;
                if (0 < num)
                {
                    int num5 = num - 1;
                    do
                    {
                        array[num4] = num5;
                        num4++;
                        num5--;
                    }
                    while (num4 < num);
                }
            }
            // num7 counts the remaining vertices and num8 is the attempt budget, set to twice that
            // count. The cursor num9 starts at n−1, so the first candidate is (n−1, 0, 1).
            int num6 = 0;
            int num7 = num;
            int num8 = num << 1;
            int num9 = num - 1;
            if (num > 2)
            {
                do
                {
                    int num10 = num8;
                    num8--;
                    // When the budget runs out, the method frees the buffer and returns false.
                    // Triangles already appended stay in result.
                    if (num10 <= 0)
                    {
                        delete((void*)array);
                        return false;
                    }
                    // u (num11), v (num9) and w (num12) each wrap to 0 once they reach num7. With
                    // 5 remaining and the cursor at 4, they are u = 4, v = 0 and w = 1.
                    int num11 = num9;
                    if (num7 <= num9)
                    {
                        num11 = 0;
                    }
                    num9 = num11 + 1;
                    if (num7 <= num9)
                    {
                        num9 = 0;
                    }
                    int num12 = num9 + 1;
                    if (num7 <= num12)
                    {
                        num12 = 0;
                    }

                    // fez decides whether the candidate is cut, given the remaining count and the
                    // index buffer.
                    if (fez(contour, num11, num9, num12, num7, array))
                    {
                        int num13 = *(int*)((nint)array + (nint)num9 * 4);
                        int num14 = *(int*)((nint)array + (nint)num12 * 4);
                        // Each point is appended at result's current count (offset 8), so the
                        // triangles follow what result already held. Points are fetched at index·8
                        // from the contour's data pointer at offset 0.
                        egx(result, (irr.core.vector2d<int>*)(array[num11] * 8 + *(int*)contour), (uint)(*(int*)((nint)result + 8)));
                        egx(result, (irr.core.vector2d<int>*)(num13 * 8 + *(int*)contour), (uint)(*(int*)((nint)result + 8)));
                        egx(result, (irr.core.vector2d<int>*)(num14 * 8 + *(int*)contour), (uint)(*(int*)((nint)result + 8)));
                        // Removing v shifts the later entries left by one, so the cursor now names
                        // the vertex that followed v.
                        num6 = num9 + 1;
                        if (num6 < num7)
                        {
                            do
                            {
                                *(int*)((nint)array + (nint)num6 * 4 - 4) = *(int*)((nint)array + (nint)num6 * 4);
                                num6++;
                            }
                            while (num6 < num7);
                        }
                        num7--;
                        // The budget resets after each cut. The loop stops at 2 remaining, so n
                        // points give n−2 triangles and 3(n−2) points; a square gives 6.
                        num8 = num7 << 1;
                    }
                }
                while (num7 > 2);
            }

            delete((void*)array);
            return true;
        }
        /// <summary>
        /// The address is data pointer + index·8, with no check against the count, so the caller
        /// must keep index below it.
        /// </summary>
        internal static unsafe irr.core.vector2d<int>* GetContourPoint(irr.core.array<irr.core.vector2d<int>>* self, uint index)
        {
            return (irr.core.vector2d<int>*)((int)(index * 8U) + *(int*)self);
        }
        internal static unsafe irr.scene.GraphicObjectLine* GetArrowLine(irr.scene.RelationArrow* self)
        {
            return *(irr.scene.GraphicObjectLine**)((nint)self + (nint)12);
        }
        internal static unsafe irr.scene.Relations* GetRelations(irr.scene.GraphicObjectGeneral* self)
        {
            return *(irr.scene.Relations**)((nint)self + (nint)204);
        }
        /// <summary>
        /// Shares offset 208 with GetCounter.
        /// </summary>
        internal static unsafe void IncrementCounter(irr.scene.GraphicObjectGeneral* self)
        {
            *(int*)((nint)self + (nint)208) = *(int*)((nint)self + (nint)208) + 1;
        }
        internal static unsafe int GetCounter(irr.scene.GraphicObjectGeneral* self)
        {
            return *(int*)((nint)self + (nint)208);
        }
        /// <summary>
        /// Also resets the counter at offset 200, as ResetVisibilityCounter does.
        /// </summary>
        internal static unsafe void SetVisible(irr.scene.CUniversalSceneNode* self, [MarshalAs(UnmanagedType.U1)] bool isVisible)
        {
            *(bool*)((nint)self + 180) = isVisible;
            *(int*)((nint)self + 200) = 0;
        }
        internal static unsafe void ResetVisibilityCounter(irr.scene.CUniversalSceneNode* self)
        {
            *(int*)((nint)self + 200) = 0;
        }
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool IsMarked(irr.scene.CUniversalSceneNode* self)
        {
            return *(byte*)((nint)self + 289) != 0;
        }
        /// <summary>
        /// Set as a flag at offset 216; RebuildGeometry and UpdateIfDirty clear it.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool IsGeometryDirty(irr.scene.CUniversalSceneNode* self)
        {
            return *(byte*)((nint)self + 216) != 0;
        }
        /// <summary>
        /// Set by MarkTransformDirty, SetRotation and SetScale; cleared by UpdateTransform and
        /// UpdateIfDirty.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool IsTransformDirty(irr.scene.CUniversalSceneNode* self)
        {
            return *(byte*)((nint)self + 217) != 0;
        }
        internal static unsafe void SetRelations(irr.scene.CUniversalSceneNode* self, irr.scene.Relations* rels)
        {
        }
        internal static unsafe void MarkTransformDirty(irr.scene.CUniversalSceneNode* self)
        {
            *(sbyte*)((nint)self + 217) = 1;
        }
        /// <summary>
        /// The flag is cleared before fgz runs, so if fgz sets it again that mark survives.
        /// </summary>
        internal static unsafe void UpdateTransform(irr.scene.CUniversalSceneNode* self)
        {
            *(sbyte*)((nint)self + 217) = 0;
            fgz(self);
        }
        internal static unsafe void MarkChanged(irr.scene.CUniversalSceneNode* self)
        {
            *(sbyte*)((nint)self + 236) = 1;
        }
        /// <summary>
        /// Reads and clears the flag in one call, so a second call returns false until MarkChanged,
        /// SetRotation or SetScale sets it again.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        internal static unsafe bool ConsumeChanged(irr.scene.CUniversalSceneNode* self)
        {
            bool result = *(byte*)((nint)self + 236) != 0;
            *(sbyte*)((nint)self + 236) = 0;
            return result;
        }
        /// <summary>
        /// Runs the geometry branch of UpdateIfDirty unconditionally. A nonzero value at offset 220
        /// is passed to fmf, and offsets 220 and 224 are zeroed before fgr runs. The dirty flag is
        /// cleared only after fgr.
        /// </summary>
        internal static unsafe void RebuildGeometry(irr.scene.CUniversalSceneNode* self)
        {
            uint num = (uint)(*(int*)((nint)self + 220));
            bool flag = num != 0U;
            if (flag)
            {
                fmf(num);
                *(int*)((nint)self + 220) = 0;
                *(int*)((nint)self + 224) = 0;
            }

            fgr(self);
            *(sbyte*)((nint)self + 216) = 0;
        }
        /// <summary>
        /// Geometry is handled before the transform, each only if its flag is set. Neither branch
        /// touches the changed flag at offset 236.
        /// </summary>
        internal static unsafe void UpdateIfDirty(irr.scene.CUniversalSceneNode* self)
        {
            bool flag = *(byte*)((nint)self + 216) != 0;
            if (flag)
            {
                uint num = (uint)(*(int*)((nint)self + 220));
                bool flag2 = num != 0U;
                if (flag2)
                {
                    fmf(num);
                    *(int*)((nint)self + 220) = 0;
                    *(int*)((nint)self + 224) = 0;
                }
                fgr(self);
                *(sbyte*)((nint)self + 216) = 0;
            }
            bool flag3 = *(byte*)((nint)self + 217) != 0;
            if (flag3)
            {
                *(sbyte*)((nint)self + 217) = 0;
                fgz(self);
            }
        }
        /// <summary>
        /// Copies the three floats at offset 304 into b and returns b.
        /// </summary>
        internal static unsafe irr.core.vector3df* GetPosition(irr.scene.CUniversalSceneNode* self, irr.core.vector3df* b)
        {
            *(float*)b = *(float*)((nint)self + 304);
            *(float*)((nint)b + 4) = *(float*)((nint)self + 304 + 4);
            *(float*)((nint)b + 8) = *(float*)((nint)self + 304 + 8);
            return b;
        }
        /// <summary>
        /// Writes the rotation both at offset 316, which GetRotation reads, and at offset 100. It
        /// sets the changed and transform-dirty flags, but fgz does not run until UpdateTransform
        /// or UpdateIfDirty is called.
        /// </summary>
        internal static unsafe void SetRotation(irr.scene.CUniversalSceneNode* self, irr.core.vector3df* newrot)
        {
            *(float*)((nint)self + 316) = *(float*)newrot;
            *(float*)((nint)self + 316 + 4) = *(float*)((nint)newrot + 4);
            *(float*)((nint)self + 316 + 8) = *(float*)((nint)newrot + 8);
            *(float*)((nint)self + 100) = *(float*)newrot;
            *(float*)((nint)self + 100 + 4) = *(float*)((nint)newrot + 4);
            *(float*)((nint)self + 100 + 8) = *(float*)((nint)newrot + 8);
            *(sbyte*)((nint)self + 236) = 1;
            *(sbyte*)((nint)self + 217) = 1;
        }
        internal static unsafe irr.core.vector3df* GetRotation(irr.scene.CUniversalSceneNode* self, irr.core.vector3df* b)
        {
            *(float*)b = *(float*)((nint)self + 316);
            *(float*)((nint)b + 4) = *(float*)((nint)self + 316 + 4);
            *(float*)((nint)b + 8) = *(float*)((nint)self + 316 + 8);
            return b;
        }
        /// <summary>
        /// Writes the scale both at offset 112 and at offset 328, which GetScale reads, and sets
        /// the same two flags as SetRotation.
        /// </summary>
        internal static unsafe void SetScale(irr.scene.CUniversalSceneNode* self, irr.core.vector3df* newscale)
        {
            *(float*)((nint)self + 112) = *(float*)newscale;
            *(float*)((nint)self + 112 + 4) = *(float*)((nint)newscale + 4);
            *(float*)((nint)self + 112 + 8) = *(float*)((nint)newscale + 8);
            *(float*)((nint)self + (nint)328) = *(float*)newscale;
            *(float*)((nint)self + (nint)328 + 4) = *(float*)((nint)newscale + 4);
            *(float*)((nint)self + (nint)328 + 8) = *(float*)((nint)newscale + 8);
            *(sbyte*)((nint)self + (nint)236) = 1;
            *(sbyte*)((nint)self + (nint)217) = 1;
        }
        internal static unsafe irr.core.vector3df* GetScale(irr.scene.CUniversalSceneNode* self, irr.core.vector3df* b)
        {
            *(float*)b = *(float*)((nint)self + (nint)328);
            *(float*)((nint)b + 4) = *(float*)((nint)self + (nint)328 + 4);
            *(float*)((nint)b + 8) = *(float*)((nint)self + (nint)328 + 8);
            return b;
        }
        /// <summary>
        /// Returns a pointer into the node at offset 240. Writes through it change the node
        /// directly and set no dirty flag.
        /// </summary>
        internal static unsafe irr.core.aabbox3df* GetBoundingBox(irr.scene.CUniversalSceneNode* self)
        {
            return (irr.core.aabbox3df*)((nint)self + (nint)240);
        }
        /// <summary>
        /// Reads the int at offset 228 as unsigned.
        /// </summary>
        internal static unsafe uint GetPrimaryId(irr.scene.CUniversalSceneNode* self)
        {
            return (uint)(*(int*)((nint)self + (nint)228));
        }
        /// <summary>
        /// Reads the int at offset 232 as unsigned.
        /// </summary>
        internal static unsafe uint GetSecondaryId(irr.scene.CUniversalSceneNode* self)
        {
            return (uint)(*(int*)((nint)self + (nint)232));
        }
        /// <summary>
        /// Sets both ints at offsets 292 and 296 to -1 and clears the byte at offset 300.
        /// </summary>
        internal static unsafe void ResetSelectionRange(irr.scene.CUniversalSceneNode* self)
        {
            *(int*)((nint)self + (nint)292) = -1;
            *(int*)((nint)self + (nint)296) = -1;
            *(sbyte*)((nint)self + (nint)300) = 0;
        }

    }
}
