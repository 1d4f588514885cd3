/*
 * Static helpers that read and write native engine structures directly through fixed byte offsets,
 * with every stored address handled as a 32-bit int. They fall into groups: equality tests for
 * colors, 16-float blocks, material layers and whole materials; accessors for growable arrays that
 * keep their data address at offset 0 and their element count at offset 8, each with a fixed
 * element stride; allocation wrappers around @new and delete; and small math, clamping and
 * lowercase helpers. Further methods set up rectangle-packer, mesh-combiner, batch and command
 * records. ctp builds on cto, and cto on ctn, so a change to one layout touches the whole chain.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using ELDENIA.Arena3D.Design;
namespace EngineLibrary
{
	internal partial class Module1
	{
		/// <summary>
		/// Binds the C runtime ceil through cdecl; the float overloads ceilf and ceil further down
		/// both widen to double, call this, and narrow the result back to float.
		/// </summary>
		[DllImport("MSVCR100.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.None, EntryPoint = "ceil", ExactSpelling = false, PreserveSig = true, SetLastError = true), SuppressUnmanagedCodeSecurity]
		[MethodImpl(MethodImplOptions.Unmanaged)]
		internal unsafe static extern double ceil(double p0);

		/// <summary>
		/// Reads the 32-bit value at byte offset 20 of the mesh and reinterprets it as unsigned.
		/// </summary>
		internal static unsafe uint ctk(irr.scene.SMesh* a)
		{
			// Offset 5 * 4 is word 5, byte 20.
			return (uint)(*(int*)((byte*)a + 5 * 4));
		}

		/// <summary>
		/// Inequality of two colors, done by comparing them as a single 32-bit word, so any
		/// differing channel byte makes the result true.
		/// </summary>
		internal static unsafe bool ctl(irr.video.SColor* a, irr.video.SColor* other)
		{
			return *(int*)other != *(int*)a;
		}

		/// <summary>
		/// Equality of two blocks of sixteen floats, checked element by element and returning false
		/// at the first mismatch.
		/// </summary>
		internal static unsafe bool ctm(irr.core.cb* a, irr.core.cb* other)
		{
			float* ptr = (float*)other;
			float* ptr2 = (float*)a;
			// Uses float comparison, so NaN never equals itself: a block holding NaN differs from
			// itself, while 0.0 and -0.0 count as equal.
			for (int i = 0; i < 16; i++)
			{
				if (ptr2[i] != ptr[i])
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Exact negation of ctm: true at the first of the sixteen floats that differ, false only
		/// when all sixteen match.
		/// </summary>
		internal static unsafe bool ctn(irr.core.cb* a, irr.core.cb* other)
		{
			float* ptr = (float*)other;
			float* ptr2 = (float*)a;
			for (int i = 0; i < 16; i++)
			{
				if (ptr2[i] != ptr[i])
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Returns true when two material layers differ, first on their packed scalar fields and
		/// then on the sixteen floats reached through the address stored at byte 12.
		/// </summary>
		internal static unsafe bool cto(irr.video.SMaterialLayer* a, irr.video.SMaterialLayer* b)
		{
			// The two masks on byte 4 (15 and 240) together cover the whole byte, the masks on
			// byte 5 cover only bits 0 and 1, and bytes 6 and 7 are compared whole.
			bool flag = *(int*)a != *(int*)b || (((int)(*(sbyte*)((byte*)a + 4) ^ *(sbyte*)((byte*)b + 4)) & 15) | (int)((uint)(byte)(*((sbyte*)a + 4) ^ *((sbyte*)b + 4)) & 240u)) != 0 || (((int)(*(sbyte*)((byte*)a + 5) ^ *(sbyte*)((byte*)b + 5)) & 1) | (int)((uint)(byte)(*((sbyte*)a + 5) ^ *((sbyte*)b + 5)) & 2u)) != 0 || *(sbyte*)((byte*)a + 6) != *(sbyte*)((byte*)b + 6) || (int)(*((sbyte*)a + 7) ^ *((sbyte*)b + 7)) != 0;
			if (flag)
			{
				return true;
			}
			uint num = (uint)(*(int*)((byte*)a + 3 * 4));
			uint num2 = (uint)(*(int*)((byte*)b + 3 * 4));
			// The 16-float blocks are compared only when the two addresses differ and neither is
			// zero; if one side is zero, or both share one block, the layers count as equal here.
			return num != num2 && num != 0 && num2 != 0 && ctn((irr.core.cb*)num, (irr.core.cb*)num2);
		}

		/// <summary>
		/// Returns true when two materials differ, checking the scalar fields first and then up to
		/// four layers.
		/// </summary>
		internal static unsafe bool ctp(irr.video.SMaterial* a, irr.video.SMaterial* b)
		{
			// Compares the words at byte offsets 64 to 80, the floats at 84 to 96 and the flag
			// bytes at 100 to 103. On byte 100 one XOR term is left unmasked, so every bit of that
			// byte counts; the masks on byte 102 (128, 15 and 112) cover all of its bits.
			bool flag = *(int*)((byte*)a + 16 * 4) != *(int*)((byte*)b + 16 * 4) || *(int*)((byte*)b + 17 * 4) != *(int*)((byte*)a + 17 * 4) || *(int*)((byte*)b + 18 * 4) != *(int*)((byte*)a + 18 * 4) || *(int*)((byte*)b + 19 * 4) != *(int*)((byte*)a + 19 * 4) || *(int*)((byte*)b + 20 * 4) != *(int*)((byte*)a + 20 * 4) || *(float*)((byte*)a + 21 * 4) != *(float*)((byte*)b + 21 * 4) || *(float*)((byte*)a + 22 * 4) != *(float*)((byte*)b + 22 * 4) || *(float*)((byte*)a + 23 * 4) != *(float*)((byte*)b + 23 * 4) || *(float*)((byte*)a + 24 * 4) != *(float*)((byte*)b + 24 * 4) || ((int)(*(sbyte*)((byte*)a + 102) ^ *(sbyte*)((byte*)b + 102)) & 128) != 0 || *(sbyte*)((byte*)a + 103) != *(sbyte*)((byte*)b + 103) || (((int)(*(sbyte*)((byte*)a + 100) ^ *(sbyte*)((byte*)b + 100)) & 1) | (int)((uint)(*((sbyte*)a + 100) ^ *((sbyte*)b + 100)) & 2u) | (int)((uint)(*((sbyte*)a + 100) ^ *((sbyte*)b + 100)) & 4u) | *(sbyte*)((byte*)a + 100) ^ *(sbyte*)((byte*)b + 100) | (int)((uint)(*((sbyte*)a + 100) ^ *((sbyte*)b + 100)) & 16u) | (int)((uint)(*((sbyte*)a + 100) ^ *((sbyte*)b + 100)) & 32u) | (int)((uint)(*((sbyte*)a + 100) ^ *((sbyte*)b + 100)) & 64u) | (int)((uint)(byte)(*((sbyte*)a + 100) ^ *((sbyte*)b + 100)) & 128u)) != 0 || *(sbyte*)((byte*)a + 101) != *(sbyte*)((byte*)b + 101) || (((int)(*(sbyte*)((byte*)a + 102) ^ *(sbyte*)((byte*)b + 102)) & 15) | (int)((uint)(byte)(*((sbyte*)a + 102) ^ *((sbyte*)b + 102)) & 112u)) != 0;
			uint num = 0;
			byte* ptr = (byte*)a;
			// Keeping the distance from a to b lets one walking pointer reach the matching layer
			// in both materials.
			long offset = (byte*)b - (byte*)a;
			// Runs only while nothing has differed yet, and stops at the first differing layer.
			while (!flag)
			{
				flag = cto((irr.video.SMaterialLayer*)ptr, (irr.video.SMaterialLayer*)(ptr + offset));
				num += 1;
				// Layers are 16 bytes apart and start at byte 0 of the material, so the four
				// checks cover bytes 0 to 63, below the scalar fields tested above.
				ptr += 16;
				// At most four layers are compared; after the fourth, num is 4 and the loop ends.
				if (num >= 4)
				{
					break;
				}
			}
			return flag;
		}

		/// <summary>
		/// Returns the address of the six floats that cts writes, at byte 36 of the mesh; it is a
		/// pointer into the mesh, not a copy.
		/// </summary>
		internal static unsafe irr.core.ca* ctr(irr.scene.SMesh* a)
		{
			return (irr.core.ca*)((byte*)a + 9 * 4);
		}

		/// <summary>
		/// Copies six consecutive floats from box into the mesh at bytes 36 to 56, the same place
		/// ctr points to.
		/// </summary>
		internal static unsafe void cts(irr.scene.SMesh* a, irr.core.ca* box)
		{
			*(float*)((byte*)a + 9 * 4) = *(float*)box;
			*(float*)((byte*)a + 10 * 4) = *(float*)((byte*)box + 1 * 4);
			*(float*)((byte*)a + 11 * 4) = *(float*)((float*)box + 2);
			*(float*)((byte*)a + 12 * 4) = *(float*)((float*)box + 3);
			*(float*)((byte*)a + 13 * 4) = *(float*)((byte*)box + 4 * 4);
			*(float*)((byte*)a + 14 * 4) = *(float*)((float*)box + 5);
		}

		internal static unsafe void ctw(irr.scene.IMesh* a)
		{
		}

		/// <summary>
		/// Element count of the array, read from byte offset 8 like the other count getters here.
		/// </summary>
		internal static unsafe uint ctx(irr.core.hy* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		/// <summary>
		/// The element address is the stored base plus index * 4. For index 3 that is base + 12,
		/// and no bounds check is made against the count at offset 8.
		/// </summary>
		internal static unsafe irr.scene.IMeshBuffer** cty(irr.core.hy* a, uint index)
		{
			return (irr.scene.IMeshBuffer**)((int)(index * 4u) + *(int*)a);
		}

		internal static unsafe void* cuf(irr.core.im* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void cuh(irr.core.im* a, irr.scene.IMeshBuffer** ptr)
		{
		}

		internal static unsafe void cui(irr.core.im* a, void* ptr)
		{
			delete(ptr);
		}

		/// <summary>
		/// Returns the character buffer whose address is stored in the first word.
		/// </summary>
		internal static unsafe char* cun(irr.core.hd* a)
		{
			return (char*)(*(int*)a);
		}

		/// <summary>
		/// Returns the pointer to the smaller value; on a tie (*a == *b) it returns b.
		/// </summary>
		internal static unsafe int* cuo(int* a, int* b)
		{
			return (!(*a < *b)) ? b : a;
		}

		/// <summary>
		/// Returns the pointer to the larger value; on a tie it returns a.
		/// </summary>
		internal static unsafe int* cup(int* a, int* b)
		{
			return (!(*a < *b)) ? a : b;
		}

		/// <summary>
		/// Clamps value into low..high: with value 12, low 0 and high 10, the first step keeps 12
		/// and the second gives 10. If low is above high, the result is high.
		/// </summary>
		internal static unsafe int cuq(int* value, int* low, int* high)
		{
			int* clampedLow = (*value < *low) ? low : value;
			int* clamped = (*clampedLow < *high) ? clampedLow : high;
			return *clamped;
		}

		/// <summary>
		/// Lowercases ASCII capitals only. Unsigned subtraction makes any x below 65 wrap to a huge
		/// number, so only 65 to 90 pass; 'C' (67) becomes 99 ('c').
		/// </summary>
		internal static uint cus(uint x)
		{
			return (uint)((x - 65u <= 25u) ? (x + 32u) : x);
		}

		/// <summary>
		/// Byte address at index in the string's buffer, read from the first word, with no length
		/// check.
		/// </summary>
		internal static unsafe sbyte* cut(irr.core.cg* a, uint index)
		{
			return (sbyte*)(*(int*)a + (int)index);
		}

		/// <summary>
		/// Returns 1, 2 or 3 for the first of ext0, ext1 or ext2 that cuu matches, starting one
		/// position past the result of cur for '.'. It returns 0 when cur gives a negative result
		/// or nothing matches.
		/// </summary>
		internal static unsafe int cuv(irr.core.cg* filename, irr.core.cg* ext0, irr.core.cg* ext1, irr.core.cg* ext2)
		{
			int num = cur(filename, '.', -1);
			if (num < 0)
			{
				return 0;
			}
			// Moves past the found character, so the extension is compared without its leading
			// dot.
			num++;
			return cuu(filename, ext0, num) ? 1 : (cuu(filename, ext1, num) ? 2 : (cuu(filename, ext2, num) ? 3 : 0));
		}

		internal static unsafe bool cuw(irr.core.cg* filename, irr.core.cg* ext0, irr.core.cg* ext1, irr.core.cg* ext2)
		{
			return cuv(filename, ext0, ext1, ext2) > 0;
		}

		/// <summary>
		/// Adds one to the 32-bit counter at byte offset 8 of the object, with no overflow check.
		/// </summary>
		internal static unsafe void cux(irr.IReferenceCounted* a)
		{
			*(int*)((byte*)a + 2 * 4) += 1;
		}

		internal static unsafe void* cvf(irr.core.ig* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void cvg(irr.core.ig* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void cvj(irr.core.fz* a, ushort* ptr)
		{
		}

		internal static unsafe void* cvp(irr.core.fz* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void cvq(irr.core.fz* a, void* ptr)
		{
			delete(ptr);
		}

		/// <summary>
		/// Copy-constructs into ptr through cfd when ptr is non-null.
		/// </summary>
		internal static unsafe void cvx(irr.core.gx* a, irr.core.cb* ptr, irr.core.cb* e)
		{
			irr.core.cb* ptr2 = ptr;
			bool flag = false;
			// flag becomes true only once the branch finishes, so the finally block frees ptr only
			// when cfd throws; the exception still propagates.
			try
			{
				if (ptr != null)
				{
					cfd(ptr, e, irr.core.cb.eConstructor.EConstructor_COPY_VALUE);
					flag = true;
				}
				else
				{
					flag = true;
				}
			}
			finally
			{
				if (!flag)
				{
					delete(ptr2, ptr);
				}
			}
		}

		internal static int abs(int _X)
		{
			return System.Math.Abs(_X);
		}

		/// <summary>
		/// Copies four 32-bit words from b into a and returns a so that calls can be chained.
		/// </summary>
		internal static unsafe irr.core.ch* cwk(irr.core.ch* a, irr.core.ch* b)
		{
			*(int*)a = *(int*)b;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)b + 1 * 4);
			*(int*)((byte*)a + 2 * 4) = *(int*)((byte*)b + 2 * 4);
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = *(int*)((byte*)b + 2 * 4 + 1 * 4);
			return a;
		}

		/// <summary>
		/// Zeroes four 32-bit words and returns the same pointer.
		/// </summary>
		internal static unsafe irr.core.ch* cdc(irr.core.ch* a)
		{
			*(int*)a = 0;
			*(int*)((byte*)a + 1 * 4) = 0;
			*(int*)((byte*)a + 2 * 4) = 0;
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = 0;
			return a;
		}

		/// <summary>
		/// True when a's area, (word3 - word1) * (word2 - word0), exceeds other's. Both are
		/// compared as unsigned, so a negative product becomes a huge area. Example: (0,0,4,3)
		/// gives 3 * 4 = 12, which beats an area of 10.
		/// </summary>
		internal static unsafe bool cwl(CRectPacker.SRect* a, CRectPacker.SRect* other)
		{
			return (uint)((*(int*)((byte*)a + 3 * 4) - *(int*)((byte*)a + 1 * 4)) * (*(int*)((byte*)a + 2 * 4) - *(int*)a)) > (uint)((*(int*)((byte*)other + 3 * 4) - *(int*)((byte*)other + 1 * 4)) * (*(int*)((byte*)other + 2 * 4) - *(int*)other));
		}

		internal static unsafe CRectPacker.SRect* cwn(CRectPacker.SRect* a)
		{
			*(int*)a = 0;
			*(int*)((byte*)a + 1 * 4) = 0;
			*(int*)((byte*)a + 2 * 4) = 0;
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = 0;
			return a;
		}

		internal static unsafe irr.core.jc* cwo(irr.core.jc* a, irr.core.jc* b)
		{
			*(int*)a = *(int*)b;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)b + 1 * 4);
			*(int*)((byte*)a + 2 * 4) = *(int*)((byte*)b + 2 * 4);
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = *(int*)((byte*)b + 2 * 4 + 1 * 4);
			return a;
		}

		/// <summary>
		/// Zeroes the first two words, then hands the blocks at byte offsets 8 and 32 to cyg and
		/// the block at offset 56 to cxv. cwx and cww later read the counts at offsets 16 and 40,
		/// which are offset 8 inside the first two blocks.
		/// </summary>
		internal static unsafe void cwp(CRectPacker* a)
		{
			*(int*)a = 0;
			*(int*)((byte*)a + 1 * 4) = 0;
			cyg((irr.core.jj*)((byte*)a + 2 * 4));
			cyg((irr.core.jj*)((byte*)a + 8 * 4));
			cxv((irr.core.jh*)((byte*)a + 14 * 4));
		}

		[SpecialName]
		internal static unsafe irr.core.jc* cwr(irr.core.jc* a, irr.core.jc* b)
		{
			*(int*)a = *(int*)b;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)b + 1 * 4);
			*(int*)((byte*)a + 2 * 4) = *(int*)((byte*)b + 2 * 4);
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = *(int*)((byte*)b + 2 * 4 + 1 * 4);
			return a;
		}

		/// <summary>
		/// True when rect1 fits inside rect2 without rotation: its width (word2 - word0) and its
		/// height (word3 - word1) must each be no larger, compared unsigned.
		/// </summary>
		internal static unsafe bool cwt(CRectPacker* a, CRectPacker.SRect* rect1, CRectPacker.SRect* rect2)
		{
			return (uint)(*(int*)((byte*)rect1 + 2 * 4) - *(int*)rect1) <= (uint)(*(int*)((byte*)rect2 + 2 * 4) - *(int*)rect2) && (uint)(*(int*)((byte*)rect1 + 3 * 4) - *(int*)((byte*)rect1 + 1 * 4)) <= (uint)(*(int*)((byte*)rect2 + 3 * 4) - *(int*)((byte*)rect2 + 1 * 4));
		}

		internal static unsafe CRectPacker.SPacked* cwv(CRectPacker.SPacked* a)
		{
			*(int*)a = 0;
			*(int*)((byte*)a + 1 * 4) = 0;
			*(int*)((byte*)a + 2 * 4) = 0;
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = 0;
			return a;
		}

		/// <summary>
		/// Bounds check against the element count of the array at byte 32 of the packer, whose
		/// count lies at byte 40.
		/// </summary>
		internal static unsafe bool cww(CRectPacker* a, int i)
		{
			return i >= 0 && i < *(int*)((byte*)a + 10 * 4);
		}

		/// <summary>
		/// Bounds check against the count of the array at byte 8 of the packer, read at byte 16.
		/// </summary>
		internal static unsafe bool cwx(CRectPacker* a, int i)
		{
			return i >= 0 && i < *(int*)((byte*)a + 4 * 4);
		}

		/// <summary>
		/// Sets the tolerance to 0.95 and the padding to 0; the technique word at byte 8 is left as
		/// it was.
		/// </summary>
		internal static unsafe CMeshCombiner* cwy(CMeshCombiner* a)
		{
			*(float*)a = 0.95f;
			*(int*)((byte*)a + 1 * 4) = 0;
			return a;
		}

		/// <summary>
		/// Fills all three fields read by the getters below: the float tolerance at byte 0, the
		/// padding at byte 4 and the technique at byte 8.
		/// </summary>
		internal static unsafe CMeshCombiner* cwy(CMeshCombiner* a, float sizingTolerance, uint texturePadding, TEXTURE_PADDING_TECHNIQUE technique)
		{
			*(float*)a = sizingTolerance;
			*(int*)((byte*)a + 1 * 4) = (int)texturePadding;
			*(int*)((byte*)a + 2 * 4) = (int)technique;
			return a;
		}

		internal static unsafe void cxg(CMeshCombiner* a, float tolerance)
		{
			*(float*)a = tolerance;
		}

		internal static unsafe void cxh(CMeshCombiner* a, uint texturePadding)
		{
			*(int*)((byte*)a + 1 * 4) = (int)texturePadding;
		}

		internal static unsafe uint cxi(CMeshCombiner* a)
		{
			return (uint)(*(int*)((byte*)a + 1 * 4));
		}

		internal static unsafe float cxj(CMeshCombiner* a)
		{
			return *(float*)a;
		}

		internal static unsafe void cxk(CMeshCombiner* a, TEXTURE_PADDING_TECHNIQUE technique)
		{
			*(int*)((byte*)a + 2 * 4) = (int)technique;
		}

		internal static unsafe TEXTURE_PADDING_TECHNIQUE cxl(CMeshCombiner* a)
		{
			return (TEXTURE_PADDING_TECHNIQUE)(*(int*)((byte*)a + 2 * 4));
		}

		internal static unsafe irr.core.cj* cxn(irr.core.cj* a, int nx, int ny)
		{
			*(int*)a = nx;
			*(int*)((byte*)a + 1 * 4) = ny;
			return a;
		}

		/// <summary>
		/// The texture slot is base + index * 4, without a bounds check.
		/// </summary>
		internal static unsafe irr.video.ITexture** cxq(irr.core.je* a, uint index)
		{
			return (irr.video.ITexture**)((int)(index * 4u) + *(int*)a);
		}

		internal static unsafe uint cxr(irr.core.je* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		/// <summary>
		/// Passes the current count (offset 8) to dan as the third argument; cyf, cyp, cyx, czg,
		/// czn and ddc follow the same pattern for their array types.
		/// </summary>
		internal static unsafe void cxu(irr.core.jh* a, int* element)
		{
			dan(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		internal static unsafe int* cxw(irr.core.jh* a, uint index)
		{
			return (int*)((int)(index * 4u) + *(int*)a);
		}

		internal static unsafe uint cxx(irr.core.jh* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		[SpecialName]
		internal static unsafe irr.core.ji* cxy(irr.core.ji* a, irr.core.ji* other)
		{
			*(int*)a = *(int*)other;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)other + 1 * 4);
			return a;
		}

		internal static unsafe irr.core.ji* cxz(irr.core.ji* a, irr.core.ji* other)
		{
			*(int*)a = *(int*)other;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)other + 1 * 4);
			return a;
		}

		internal static unsafe irr.core.jc* cwr(irr.core.jc* a)
		{
			*(int*)a = 0;
			*(int*)((byte*)a + 1 * 4) = 0;
			*(int*)((byte*)a + 2 * 4) = 0;
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = 0;
			return a;
		}

		internal static unsafe irr.core.jc* cwr(irr.core.jc* a, uint x, uint y, uint x2, uint y2)
		{
			*(int*)a = (int)x;
			*(int*)((byte*)a + 1 * 4) = (int)y;
			*(int*)((byte*)a + 2 * 4) = (int)x2;
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = (int)y2;
			return a;
		}

		/// <summary>
		/// Area of the rectangle as (y2 - y1) * (x2 - x1), made unsigned. For (2,3,7,5): width 5,
		/// height 2, area 10.
		/// </summary>
		internal static unsafe uint cya(irr.core.jc* a)
		{
			return (uint)((*(int*)((byte*)a + 3 * 4) - *(int*)((byte*)a + 1 * 4)) * (*(int*)((byte*)a + 2 * 4) - *(int*)a));
		}

		/// <summary>
		/// Width as x2 - x1; if x2 is below x1, the unsigned cast gives a huge number.
		/// </summary>
		internal static unsafe uint cyb(irr.core.jc* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4) - *(int*)a);
		}

		internal static unsafe uint cyc(irr.core.jc* a)
		{
			return (uint)(*(int*)((byte*)a + 3 * 4) - *(int*)((byte*)a + 1 * 4));
		}

		internal static unsafe void cyf(irr.core.jj* a, CRectPacker.SRect* element)
		{
			daq(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		/// <summary>
		/// The element stride is 32 bytes, matching the six words, one byte and final word that dbf
		/// copies.
		/// </summary>
		internal static unsafe CRectPacker.SRect* cyh(irr.core.jj* a, uint index)
		{
			return (CRectPacker.SRect*)((int)(index * 32u) + *(int*)a);
		}

		internal static unsafe CRectPacker.SRect* fqr(irr.core.jj* a, uint index)
		{
			return (CRectPacker.SRect*)((int)(index * 32u) + *(int*)a);
		}

		internal static unsafe uint cyi(irr.core.jj* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		/// <summary>
		/// Bit 1 (value 2) of byte 20 records that dci has already processed the elements, so later
		/// calls do nothing until something clears the bit.
		/// </summary>
		internal static unsafe void cyj(irr.core.jj* a)
		{
			if ((*((sbyte*)a + 20) & 2) == 0)
			{
				uint num = (uint)(*(int*)((byte*)a + 2 * 4));
				// With zero or one element dci is skipped, but the bit below is still set.
				if (num > 1)
				{
					dci((CRectPacker.SRect*)(*(int*)a), (int)num);
				}
			}
			*((sbyte*)a + 20) |= 2;
		}

		internal static unsafe void* cyl(irr.core.jk* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void cym(irr.core.jk* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void cyp(irr.core.ja* a, irr.core.jc* element)
		{
			dat(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		internal static unsafe irr.core.jc* cyq(irr.core.ja* a, uint index)
		{
			// Rectangles here are four 32-bit words, hence a stride of 16.
			return (irr.core.jc*)((int)(index * 16u) + *(int*)a);
		}

		internal static unsafe irr.core.jc* fqs(irr.core.ja* a, uint index)
		{
			return (irr.core.jc*)((int)(index * 16u) + *(int*)a);
		}

		internal static unsafe uint cyr(irr.core.ja* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		internal static unsafe void* cyt(irr.core.jl* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void cyu(irr.core.jl* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void cyx(irr.core.jd* a, CRectPacker.SPacked* element)
		{
			daw(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		internal static unsafe CRectPacker.SPacked* cyz(irr.core.jd* a, uint index)
		{
			// Packed entries are five words (20 bytes), the same five that dbg and cwv copy.
			return (CRectPacker.SPacked*)((int)(index * 20u) + *(int*)a);
		}

		internal static unsafe uint cza(irr.core.jd* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		internal static unsafe void* czc(irr.core.jm* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void czd(irr.core.jm* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void czg(irr.core.jb* a, irr.core.jd* element)
		{
			daz(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		internal static unsafe irr.core.jd* czh(irr.core.jb* a, uint index)
		{
			// The stride is 24 bytes per element, and no bounds check is made.
			return (irr.core.jd*)((int)(index * 24u) + *(int*)a);
		}

		internal static unsafe void* czj(irr.core.jn* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void czk(irr.core.jn* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void czn(irr.core.jf* a, irr.core.cj* element)
		{
			dbb(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		internal static unsafe irr.core.cj* czo(irr.core.jf* a, uint index)
		{
			// Pairs of two ints, stride 8, matching what cxn writes.
			return (irr.core.cj*)((int)(index * 8u) + *(int*)a);
		}

		internal static unsafe void* czq(irr.core.jo* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void czr(irr.core.jo* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe irr.scene.IMeshSceneNode** czu(irr.core.jg* a, uint index)
		{
			return (irr.scene.IMeshSceneNode**)((int)(index * 4u) + *(int*)a);
		}

		internal static unsafe uint czv(irr.core.jg* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		internal static unsafe void* czx(irr.core.jp* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void czy(irr.core.jp* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void dap(irr.core.jr* a, int* ptr)
		{
		}

		internal static unsafe irr.core.ji* cxy(irr.core.ji* a, uint nx, uint ny)
		{
			*(int*)a = (int)nx;
			*(int*)((byte*)a + 1 * 4) = (int)ny;
			return a;
		}

		internal static unsafe void das(irr.core.jk* a, CRectPacker.SRect* ptr)
		{
		}

		internal static unsafe void day(irr.core.jm* a, CRectPacker.SPacked* ptr)
		{
		}

		internal static unsafe void dbe(irr.core.jp* a, irr.scene.IMeshSceneNode** ptr)
		{
		}

		/// <summary>
		/// Copies words 0 to 5, the single byte at offset 24 and word 7; bytes 25 to 27 are not
		/// copied.
		/// </summary>
		internal static unsafe CRectPacker.SRect* dbf(CRectPacker.SRect* a, CRectPacker.SRect* b)
		{
			*(int*)a = *(int*)b;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)b + 1 * 4);
			*(int*)((byte*)a + 2 * 4) = *(int*)((byte*)b + 2 * 4);
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = *(int*)((byte*)b + 2 * 4 + 1 * 4);
			*(int*)((byte*)a + 4 * 4) = *(int*)((byte*)b + 4 * 4);
			*(int*)((byte*)a + 5 * 4) = *(int*)((byte*)b + 5 * 4);
			*((sbyte*)a + 24) = *((sbyte*)b + 24);
			*(int*)((byte*)a + 7 * 4) = *(int*)((byte*)b + 7 * 4);
			return a;
		}

		[SpecialName]
		internal static unsafe CRectPacker.SPacked* cwv(CRectPacker.SPacked* a, CRectPacker.SPacked* b)
		{
			*(int*)a = *(int*)b;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)b + 1 * 4);
			*(int*)((byte*)a + 2 * 4) = *(int*)((byte*)b + 2 * 4);
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = *(int*)((byte*)b + 2 * 4 + 1 * 4);
			*(int*)((byte*)a + 4 * 4) = *(int*)((byte*)b + 4 * 4);
			return a;
		}

		internal static unsafe CRectPacker.SPacked* dbg(CRectPacker.SPacked* a, CRectPacker.SPacked* b)
		{
			*(int*)a = *(int*)b;
			*(int*)((byte*)a + 1 * 4) = *(int*)((byte*)b + 1 * 4);
			*(int*)((byte*)a + 2 * 4) = *(int*)((byte*)b + 2 * 4);
			*(int*)((byte*)a + 2 * 4 + 1 * 4) = *(int*)((byte*)b + 2 * 4 + 1 * 4);
			*(int*)((byte*)a + 4 * 4) = *(int*)((byte*)b + 4 * 4);
			return a;
		}

		/// <summary>
		/// Stores *e into the slot only if the slot is non-null; a null slot is skipped silently.
		/// </summary>
		internal static unsafe void dbi(irr.core.jr* a, int* ptr, int* e)
		{
			if (ptr != null)
			{
				*ptr = *e;
			}
		}

		/// <summary>
		/// Copy-constructs four words from e into ptr, written as two pairs, with the same
		/// free-on-throw guard as cvx.
		/// </summary>
		internal static unsafe void dbo(irr.core.jl* a, irr.core.jc* ptr, irr.core.jc* e)
		{
			irr.core.jc* ptr2 = ptr;
			bool flag = false;
			try
			{
				if (ptr != null)
				{
					*(int*)ptr = *(int*)e;
					*(int*)((byte*)ptr + 1 * 4) = *(int*)((byte*)e + 1 * 4);
					irr.core.ji* ptr3 = (irr.core.ji*)((byte*)ptr + 2 * 4);
					*(int*)ptr3 = *(int*)((byte*)e + 2 * 4);
					*(int*)((byte*)ptr3 + 1 * 4) = *(int*)((byte*)e + 2 * 4 + 1 * 4);
					flag = true;
				}
				else
				{
					flag = true;
				}
			}
			finally
			{
				if (!flag)
				{
					delete(ptr2, ptr);
				}
			}
		}

		internal static unsafe void dbp(irr.core.jl* a, irr.core.jc* ptr)
		{
		}

		/// <summary>
		/// Same as dbo plus the fifth word at byte 16, giving a full five-word packed entry.
		/// </summary>
		internal static unsafe void dbs(irr.core.jm* a, CRectPacker.SPacked* ptr, CRectPacker.SPacked* e)
		{
			CRectPacker.SPacked* ptr2 = ptr;
			bool flag = false;
			try
			{
				if (ptr != null)
				{
					*(int*)ptr = *(int*)e;
					*(int*)((byte*)ptr + 1 * 4) = *(int*)((byte*)e + 1 * 4);
					irr.core.ji* ptr3 = (irr.core.ji*)((byte*)ptr + 2 * 4);
					*(int*)ptr3 = *(int*)((byte*)e + 2 * 4);
					*(int*)((byte*)ptr3 + 1 * 4) = *(int*)((byte*)e + 2 * 4 + 1 * 4);
					*(int*)((byte*)ptr + 4 * 4) = *(int*)((byte*)e + 4 * 4);
					flag = true;
				}
				else
				{
					flag = true;
				}
			}
			finally
			{
				if (!flag)
				{
					delete(ptr2, ptr);
				}
			}
		}

		/// <summary>
		/// Copies the two words of e into ptr under the same guard pattern.
		/// </summary>
		internal static unsafe void dbz(irr.core.jo* a, irr.core.cj* ptr, irr.core.cj* e)
		{
			irr.core.cj* ptr2 = ptr;
			bool flag = false;
			try
			{
				if (ptr != null)
				{
					*(int*)ptr = *(int*)e;
					*(int*)((byte*)ptr + 1 * 4) = *(int*)((byte*)e + 1 * 4);
					flag = true;
				}
				else
				{
					flag = true;
				}
			}
			finally
			{
				if (!flag)
				{
					delete(ptr2, ptr);
				}
			}
		}

		internal static unsafe void dca(irr.core.jo* a, irr.core.cj* ptr)
		{
		}

		internal static unsafe void* dcl(irr.core.jr* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void dcm(irr.core.jr* a, void* ptr)
		{
			delete(ptr);
		}

		/// <summary>
		/// Returns the vertex data address stored in the first word.
		/// </summary>
		internal static unsafe irr.video.S3DVertex* dcr(irr.core.gb* a)
		{
			return (irr.video.S3DVertex*)(*(int*)a);
		}

		internal static unsafe ushort* dcs(irr.core.fy* a)
		{
			return (ushort*)(*(int*)a);
		}

		internal static unsafe uint dct(irr.core.fy* a)
		{
			return (uint)(*(int*)((byte*)a + 2 * 4));
		}

		internal static unsafe void* dcu(irr.core.jq* a, uint cnt)
		{
			return @new(cnt);
		}

		internal static unsafe void dcw(irr.core.jq* a, void* ptr)
		{
			delete(ptr);
		}

		internal static unsafe void dcz(irr.core.jq* a, irr.video.ITexture** ptr)
		{
		}

		/// <summary>
		/// Stores the texture address into the slot if the slot is non-null.
		/// </summary>
		internal static unsafe void dda(irr.core.jq* a, irr.video.ITexture** ptr, irr.video.ITexture** e)
		{
			if (ptr != null)
			{
				*(int*)ptr = *(int*)e;
			}
		}

		internal static unsafe void ddc(irr.core.je* a, irr.video.ITexture** element)
		{
			ddb(a, element, (uint)(*(int*)((byte*)a + 2 * 4)));
		}

		/// <summary>
		/// Stores width then height as two consecutive 32-bit words.
		/// </summary>
		internal static unsafe irr.core.bf* ddd(irr.core.bf* a, uint* width, uint* height)
		{
			*(int*)a = *(int*)width;
			*(int*)((byte*)a + 1 * 4) = *(int*)height;
			return a;
		}

		/// <summary>
		/// Computed in double through Math.Log and narrowed to float; zero gives negative infinity
		/// and negatives give NaN.
		/// </summary>
		internal static float logf(float _X)
		{
			return (float)System.Math.Log((double)_X);
		}

		internal static float powf(float _X, float _Y)
		{
			return (float)System.Math.Pow((double)_X, (double)_Y);
		}

		internal static float pow(float _X, float _Y)
		{
			return (float)System.Math.Pow((double)_X, (double)_Y);
		}

		internal static float ceilf(float _X)
		{
			return (float)Module1.ceil((double)_X);
		}

		internal static float ceil(float _X)
		{
			return (float)Module1.ceil((double)_X);
		}

		/// <summary>
		/// Fills the batch record: two 100-byte buffers from fme at words 0 and 1, the value 25 at
		/// words 2, 3 and 7, zero at words 4, 5 and 8, and -1 at word 6.
		/// </summary>
		internal static unsafe CUnmanagedBatch* dde(CUnmanagedBatch* a)
		{
			*(int*)a = (int)Module1.fme(100u);
			*(int*)((byte*)a + 1 * 4) = (int)Module1.fme(100u);
			*(int*)((byte*)a + 2 * 4) = 25;
			*(int*)((byte*)a + 3 * 4) = 25;
			*(int*)((byte*)a + 4 * 4) = 0;
			*(int*)((byte*)a + 5 * 4) = 0;
			*(int*)((byte*)a + 6 * 4) = -1;
			*(int*)((byte*)a + 8 * 4) = 0;
			*(int*)((byte*)a + 7 * 4) = 25;
			return a;
		}

		/// <summary>
		/// Builds a 40-byte command holding one node id and one three-double position.
		/// </summary>
		internal static unsafe CUnmanagedCommand* ddq(int nodeID, Vector vector)
		{
			CUnmanagedCommand* memory = (CUnmanagedCommand*)@new(40u);
			CUnmanagedCommand* command;
			bool flag = false;
			// flag is set after construction, so memory is freed only if cbd throws.
			try
			{
				if (memory != null)
				{
					command = cbd(memory);
				}
				else
				{
					command = null;
				}
				flag = true;
			}
			finally
			{
				if (!flag)
				{
					delete((void*)memory);
				}
			}
			// Three doubles are written in the order X, Z, Y, so readers of this buffer find Y
			// last.
			void* ptr = Module1.fme(24u);
			*(int*)((byte*)command + 3 * 4) = (int)ptr;
			double* ptr2 = (double*)ptr;
			*ptr2 = vector.X;
			ptr2++;
			*ptr2 = vector.Z;
			*(double*)((byte*)ptr2 + 1 * 8) = vector.Y;
			// One-int buffer for nodeID, with its address kept in word 2; words 5 and 6 are then
			// set to 1 and 3, and word 4 to 0.
			void* ptr3 = Module1.fme(4u);
			*(int*)((byte*)command + 2 * 4) = (int)ptr3;
			*(int*)ptr3 = nodeID;
			*(int*)((byte*)command + 5 * 4) = 1;
			*(int*)((byte*)command + 6 * 4) = 3;
			*(int*)((byte*)command + 4 * 4) = 0;
			return command;
		}

		/// <summary>
		/// Runs cbo on the member at byte 12 before calling dee on the whole selector, in that
		/// order.
		/// </summary>
		internal static unsafe void deg(irr.scene.CTriangleSelectorUSN* a)
		{
			cbo((irr.core.cc*)((byte*)a + 3 * 4));
			dee(a);
		}

		/// <summary>
		/// Returns the node address stored at byte 8 whatever triangleIndex is given.
		/// </summary>
		internal static unsafe irr.scene.ISceneNode* deh(irr.scene.CTriangleSelectorUSN* a, uint triangleIndex)
		{
			return (irr.scene.ISceneNode*)(*(int*)((byte*)a + 2 * 4));
		}
	}
}
