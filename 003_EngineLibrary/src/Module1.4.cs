/*
 * Static helpers that work on native object layouts through raw pointers and fixed byte offsets.
 * Addresses are stored in and rebuilt from 32-bit ints throughout. They cover small vector math
 * for the mesh loader, one-slot pointer holders whose first four bytes are zeroed by their
 * initializers and read back by their accessors, growable arrays that keep a data pointer at
 * offset 0 and a count at offset 8, and a wide-string buffer that starts on inline storage and
 * moves to the heap when it outgrows it. HRESULT helpers turn allocation and Win32 failures into
 * exceptions, and flag accessors cover helper objects and camera widgets.
 */
using ATL;
using EngineLibrary;
using irr.core;
using irr.scene;

internal unsafe partial class Module1
{
	internal unsafe static void* dxl(CTransformStack* self, uint flags)
	{
		// eik runs on the object first. Its memory is freed only when bit 0 of flags is set, so
		// flags 0 tears the object down in place. The same pointer is returned in both cases.
		eik(self);
		if ((flags & 1u) != 0u)
		{
			delete((void*)self);
		}
		return (void*)self;
	}

	/// <summary>
	/// Returns the unsigned angle in radians between (ax, ay) and (bx, by), as acos of the dot
	/// product over the product of the two lengths. For example, (1,0) and (0,1) give acos(0) ≈
	/// 1.5708. A zero-length vector gives 0/0, a NaN that Acos passes through.
	/// </summary>
	internal unsafe static float dyu(SkpMeshFileLoader* self, float ax, float ay, float bx, float by)
	{
		float lengthB;
		double bxValue;
		float lengthA;
		double ayValue;
		double component = (double)ax;
		ayValue = (double)ay;
		lengthA = (float)System.Math.Sqrt((double)((float)(ayValue * ayValue + component * component)));
		bxValue = (double)bx;
		component = (double)by;
		lengthB = (float)System.Math.Sqrt((double)((float)(component * component + bxValue * bxValue)));
		return (float)System.Math.Acos((double)((float)((double)((float)((double)ax * (double)bx + (double)ay * (double)by)) / ((double)lengthB * (double)lengthA))));
	}

	/// <summary>
	/// Snaps each of the three floats at offsets 0, 4 and 8 to exactly zero when its magnitude is
	/// below 0.0001. For example, (0.00005, -0.2, -0.00009) becomes (0, -0.2, 0), and a value of
	/// exactly 0.0001 is kept.
	/// </summary>
	internal unsafe static void dyv(SkpMeshFileLoader* self, bz* _v)
	{
		float magnitude;
		if (*(float*)_v < 0f)
		{
			magnitude = -*(float*)_v;
		}
		else
		{
			magnitude = *(float*)_v;
		}
		if ((double)magnitude < 0.0001)
		{
			*(float*)_v = 0f;
		}
		if (*(float*)((byte*)_v + 4L) < 0f)
		{
			magnitude = -*(float*)((byte*)_v + 4L);
		}
		else
		{
			magnitude = *(float*)((byte*)_v + 4L);
		}
		if ((double)magnitude < 0.0001)
		{
			*(float*)((byte*)_v + 4L) = 0f;
		}
		if (*(float*)((byte*)_v + 8L) < 0f)
		{
			magnitude = -*(float*)((byte*)_v + 8L);
		}
		else
		{
			magnitude = *(float*)((byte*)_v + 8L);
		}
		if ((double)magnitude < 0.0001)
		{
			*(float*)((byte*)_v + 8L) = 0f;
		}
	}

	/// <summary>
	/// Maps a unit code to a scale factor: code 0 gives 1.0, 1 gives 1/12, 2 gives 25.4, 3 gives 2.54
	/// and 4 gives 0.0254. Codes outside 0 to 4 keep the default of 1.0.
	/// </summary>
	internal unsafe static double dyx(SkpMeshFileLoader* self, int unit)
	{
		double result = 1.0;
		if (unit != 0)
		{
			if (unit != 1)
			{
				if (unit != 2)
				{
					if (unit != 3)
					{
						if (unit == 4)
						{
							result = 0.0254;
						}
					}
					else
					{
						result = 2.54;
					}
				}
				else
				{
					result = 25.4;
				}
			}
			else
			{
				result = 1.0 / 12.0;
			}
		}
		else
		{
			result = 1.0;
		}
		return result;
	}

	/// <summary>
	/// Rotates the point's Y and Z (offsets 4 and 8) about the center's Y and Z; X is never
	/// touched. The angle is multiplied by bcu before it goes to Cos and Sin.
	/// </summary>
	internal unsafe static void dzo(bz* self, double degrees, bz* center)
	{
		degrees = (double)bcu * degrees;
		// Both offsets are read before any write to self, so the rotation uses the original Y and
		// Z even though self is overwritten below.
		double offsetZ = (double)(*(float*)((byte*)self + 8L) - *(float*)((byte*)center + 8L));
		double cosine = System.Math.Cos(degrees);
		double sine = System.Math.Sin(degrees);
		double offsetY = (double)(*(float*)((byte*)self + 4L) - *(float*)((byte*)center + 4L));
		// Uses z' = z·cos + y·sin and y' = y·cos − z·sin, then adds the center back. With the
		// center at the origin, cos 0 and sin 1, the point (0,1,0) goes to (0,0,1).
		float rotatedZ = (float)(offsetZ * cosine + offsetY * sine);
		*(float*)((byte*)self + 4L) = (float)(offsetY * cosine - offsetZ * sine);
		*(float*)((byte*)self + 8L) = rotatedZ;
		*(float*)((byte*)self + 8L) = (float)((double)(*(float*)((byte*)center + 8L)) + (double)rotatedZ);
		*(float*)((byte*)self + 4L) = (float)((double)(*(float*)((byte*)center + 4L)) + (double)(*(float*)((byte*)self + 4L)));
	}

	/// <summary>
	/// Fills six floats: min x, y and z at offsets 0–8 and max x, y and z at 12–20. Nothing checks
	/// that min is less than or equal to max.
	/// </summary>
	internal unsafe static ca* cfe(ca* self, bz* min, bz* max)
	{
		*(float*)self = *(float*)min;
		*(float*)((byte*)self + 4L) = *(float*)((byte*)min + 4L);
		*(float*)((byte*)self + 8L) = *(float*)((byte*)min + 8L);
		*(float*)((byte*)self + 12L) = *(float*)max;
		*(float*)((byte*)self + 16L) = *(float*)((byte*)max + 4L);
		*(float*)((byte*)self + 20L) = *(float*)((byte*)max + 8L);
		return self;
	}

	internal unsafe static void dzs(ke* self, char** element)
	{
		// Passes the current count as the position, so efu receives the element to place at the
		// end.
		efu(self, element, (uint)(*(int*)((byte*)self + 8L)));
	}

	internal unsafe static char** dzu(ke* self, uint index)
	{
		// Element address is the data pointer plus four bytes per index, with no bounds check
		// against the count.
		return (char**)((int)(index * 4u) + *(int*)self);
	}

	internal unsafe static uint dzv(ke* self)
	{
		return (uint)(*(int*)((byte*)self + 8L));
	}

	internal unsafe static void* dzx(kf* self, uint cnt)
	{
		return @new(cnt);
	}

	internal unsafe static void dzy(kf* self, void* ptr)
	{
		delete(ptr);
	}

	/// <summary>
	/// Clears the held pointer to null. Every other initializer here that writes 0 to the first int
	/// works the same way.
	/// </summary>
	internal unsafe static lt* dzz(lt* self)
	{
		*(int*)self = 0;
		return self;
	}

	/// <summary>
	/// Returns the address of the slot itself, so a caller can hand it out as an out-parameter to
	/// be filled.
	/// </summary>
	internal unsafe static ISkpApplication** eab(mw* self)
	{
		return (ISkpApplication**)self;
	}

	/// <summary>
	/// Returns the held pointer value reinterpreted as a different type. It is null if nothing was
	/// stored.
	/// </summary>
	internal unsafe static mx* eac(mw* self)
	{
		return (mx*)(*(int*)self);
	}

	internal unsafe static lu* eae(lu* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpFileReader** eag(my* self)
	{
		return (ISkpFileReader**)self;
	}

	internal unsafe static mz* eah(my* self)
	{
		return (mz*)(*(int*)self);
	}

	internal unsafe static lv* eaj(lv* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpDocument* eal(na* self)
	{
		return (ISkpDocument*)(*(int*)self);
	}

	internal unsafe static ISkpDocument** eam(na* self)
	{
		return (ISkpDocument**)self;
	}

	internal unsafe static nb* ean(na* self)
	{
		return (nb*)(*(int*)self);
	}

	internal unsafe static lw* eap(lw* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpTextureWriter2** ear(nd* self)
	{
		return (ISkpTextureWriter2**)self;
	}

	internal unsafe static ne* eas(nd* self)
	{
		return (ne*)(*(int*)self);
	}

	internal unsafe static lx* eau(lx* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpEntityProvider** eaw(nf* self)
	{
		return (ISkpEntityProvider**)self;
	}

	internal unsafe static ng* eax(nf* self)
	{
		return (ng*)(*(int*)self);
	}

	/// <summary>
	/// Points the buffer field at the inline storage that starts at offset 4 before converting. egc
	/// and ehv compare against that address to tell inline from heap storage.
	/// </summary>
	internal unsafe static ct* eaz(ct* self, sbyte* psz)
	{
		*(int*)self = (int)((byte*)self + 4L);
		egc(self, psz, 3u);
		return self;
	}

	internal unsafe static void eba(ct* self)
	{
		char* buffer;
		// Frees only a buffer that was moved to the heap. The inline storage is part of the object
		// and must not be passed to free.
		if ((buffer = (char*)(*(int*)self)) != (byte*)self + 4L)
		{
			free((void*)buffer);
		}
	}

	internal unsafe static char* ebb(ct* self)
	{
		return (char*)(*(int*)self);
	}

	internal unsafe static ly* ebc(ly* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpOptionsManager** ebe(nh* self)
	{
		return (ISkpOptionsManager**)self;
	}

	internal unsafe static ni* ebf(nh* self)
	{
		return (ni*)(*(int*)self);
	}

	internal unsafe static lz* ebh(lz* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpOptionsProvider** ebj(nj* self)
	{
		return (ISkpOptionsProvider**)self;
	}

	internal unsafe static nk* ebk(nj* self)
	{
		return (nk*)(*(int*)self);
	}

	internal unsafe static ma* ebm(ma* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpNamedValues** ebo(nl* self)
	{
		return (ISkpNamedValues**)self;
	}

	internal unsafe static nm* ebp(nl* self)
	{
		return (nm*)(*(int*)self);
	}

	internal unsafe static bool ebq(nl* self, ISkpNamedValues* pT)
	{
		// Returns true when the held pointer differs from pT. egg is the equality form.
		return (byte)((((*(int*)self == (int)pT) ? 1 : 0) == 0) ? 1 : 0) != 0;
	}

	internal unsafe static md* ebs(md* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpNamedValue** ebu(nn* self)
	{
		return (ISkpNamedValue**)self;
	}

	internal unsafe static no* ebv(nn* self)
	{
		return (no*)(*(int*)self);
	}

	internal unsafe static me* ebx(me* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static IStream* ebz(np* self)
	{
		return (IStream*)(*(int*)self);
	}

	internal unsafe static IStream** eca(np* self)
	{
		return (IStream**)self;
	}

	internal unsafe static mf* ecc(mf* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpTextureWriter** ece(nq* self)
	{
		return (ISkpTextureWriter**)self;
	}

	internal unsafe static ns* ecf(nq* self)
	{
		return (ns*)(*(int*)self);
	}

	internal unsafe static mg* ech(mg* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpTexture** ecj(nt* self)
	{
		return (ISkpTexture**)self;
	}

	internal unsafe static nu* eck(nt* self)
	{
		return (nu*)(*(int*)self);
	}

	internal unsafe static mh* ecm(mh* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpMaterials** eco(nw* self)
	{
		return (ISkpMaterials**)self;
	}

	internal unsafe static oa* ecp(nw* self)
	{
		return (oa*)(*(int*)self);
	}

	internal unsafe static mi* ecr(mi* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpMaterial* ect(ob* self)
	{
		return (ISkpMaterial*)(*(int*)self);
	}

	internal unsafe static ISkpMaterial** ecu(ob* self)
	{
		return (ISkpMaterial**)self;
	}

	internal unsafe static oc* ecv(ob* self)
	{
		return (oc*)(*(int*)self);
	}

	internal unsafe static mj* ecx(mj* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpEntities* ecz(od* self)
	{
		return (ISkpEntities*)(*(int*)self);
	}

	internal unsafe static ISkpEntities** eda(od* self)
	{
		return (ISkpEntities**)self;
	}

	internal unsafe static mk* edc(mk* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpEntity** ede(oe* self)
	{
		return (ISkpEntity**)self;
	}

	internal unsafe static of* edf(oe* self)
	{
		return (of*)(*(int*)self);
	}

	internal unsafe static ml* edh(ml* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpFace* edj(og* self)
	{
		return (ISkpFace*)(*(int*)self);
	}

	internal unsafe static ISkpFace** edk(og* self)
	{
		return (ISkpFace**)self;
	}

	internal unsafe static mm* edm(mm* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpComponentInstance** edo(oh* self)
	{
		return (ISkpComponentInstance**)self;
	}

	internal unsafe static oi* edp(oh* self)
	{
		return (oi*)(*(int*)self);
	}

	internal unsafe static mn* edr(mn* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpComponentDefinition* edt(oj* self)
	{
		return (ISkpComponentDefinition*)(*(int*)self);
	}

	internal unsafe static ISkpComponentDefinition** edu(oj* self)
	{
		return (ISkpComponentDefinition**)self;
	}

	internal unsafe static mo* edw(mo* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpTransform** edy(ok* self)
	{
		return (ISkpTransform**)self;
	}

	internal unsafe static ol* edz(ok* self)
	{
		return (ol*)(*(int*)self);
	}

	internal unsafe static mp* eeb(mp* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpGroup* eed(om* self)
	{
		return (ISkpGroup*)(*(int*)self);
	}

	internal unsafe static ISkpGroup** eee(om* self)
	{
		return (ISkpGroup**)self;
	}

	internal unsafe static oo* eef(om* self)
	{
		return (oo*)(*(int*)self);
	}

	internal unsafe static void eej(mq* self, bz* element)
	{
		// Passes the current count as the position, so egu receives the element to place at the
		// end.
		egu(self, element, (uint)(*(int*)((byte*)self + 8L)));
	}

	internal unsafe static bz* eek(mq* self, uint index)
	{
		// Elements are 12 bytes wide (three floats), so index 2 sits 24 bytes after the data
		// pointer. There is no bounds check.
		return (bz*)((int)(index * 12u) + *(int*)self);
	}

	internal unsafe static uint eel(mq* self)
	{
		return (uint)(*(int*)((byte*)self + 8L));
	}

	internal unsafe static void* een(op* self, uint cnt)
	{
		return @new(cnt);
	}

	internal unsafe static void eeo(op* self, void* ptr)
	{
		delete(ptr);
	}

	internal unsafe static void eer(oq* self, ga* element)
	{
		egx(self, element, (uint)(*(int*)((byte*)self + 8L)));
	}

	internal unsafe static ga* ees(oq* self, uint index)
	{
		// Elements here are 8 bytes wide (two floats).
		return (ga*)((int)(index * 8u) + *(int*)self);
	}

	internal unsafe static uint eet(oq* self)
	{
		return (uint)(*(int*)((byte*)self + 8L));
	}

	internal unsafe static void* eev(os* self, uint cnt)
	{
		return @new(cnt);
	}

	internal unsafe static void eew(os* self, void* ptr)
	{
		delete(ptr);
	}

	internal unsafe static ISkpUVHelper* eez(ot* self)
	{
		return (ISkpUVHelper*)(*(int*)self);
	}

	internal unsafe static ISkpUVHelper** efa(ot* self)
	{
		return (ISkpUVHelper**)self;
	}

	internal unsafe static ISkpPolygonMesh* efe(ou* self)
	{
		return (ISkpPolygonMesh*)(*(int*)self);
	}

	internal unsafe static ISkpPolygonMesh** eff(ou* self)
	{
		return (ISkpPolygonMesh**)self;
	}

	internal unsafe static ov* efg(ou* self)
	{
		return (ov*)(*(int*)self);
	}

	internal unsafe static mt* efi(mt* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ISkpCorrectPerspective* efk(ow* self)
	{
		return (ISkpCorrectPerspective*)(*(int*)self);
	}

	internal unsafe static ISkpCorrectPerspective** efl(ow* self)
	{
		return (ISkpCorrectPerspective**)self;
	}

	/// <summary>
	/// Destroying a char* slot does nothing. The pointed-to characters are not released here.
	/// </summary>
	internal unsafe static void efw(kf* self, char** ptr)
	{
	}

	internal unsafe static mw* efx(mw* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static my* efy(my* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static na* efz(na* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nd* ega(nd* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nf* egb(nf* self)
	{
		*(int*)self = 0;
		return self;
	}

	/// <summary>
	/// Converts a narrow string to UTF-16 in the given code page. A null psz stores a null buffer
	/// pointer. The length includes the terminator, so "abc" asks for 4 wide characters, and
	/// anything up to 128 stays in the inline buffer.
	/// </summary>
	internal unsafe static void egc(ct* self, sbyte* psz, uint nCodePage)
	{
		if (psz == null)
		{
			*(int*)self = 0;
			return;
		}
		int length = lstrlenA(psz) + 1;
		ehv((char**)self, length, (char*)((byte*)self + 4L), 128);
		// The first attempt assumes one wide character per input byte.
		if (0 == MultiByteToWideChar(nCodePage, 0u, psz, length, (char*)(*(int*)self), length))
		{
			// 122 is the Win32 insufficient-buffer code. Only then is the exact size queried with
			// a null output buffer, the buffer resized and the conversion retried.
			if (GetLastError() == 122u)
			{
				int requiredLength = MultiByteToWideChar(nCodePage, 0u, psz, length, null, 0);
				ehv((char**)self, requiredLength, (char*)((byte*)self + 4L), 128);
				if (0 != MultiByteToWideChar(nCodePage, 0u, psz, length, (char*)(*(int*)self), requiredLength))
				{
					return;
				}
			}
			// Any other failure, or a failed retry, ends in ehx, which throws from GetLastError.
			ehx();
		}
	}

	internal unsafe static nh* egd(nh* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nj* ege(nj* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nl* egf(nl* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static bool egg(nl* self, ISkpNamedValues* pT)
	{
		return (byte)((*(int*)self == (int)pT) ? 1 : 0) != 0;
	}

	internal unsafe static nn* egh(nn* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static np* egi(np* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nq* egj(nq* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nt* egk(nt* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static nw* egl(nw* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ob* egm(ob* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static od* egn(od* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static oe* ego(oe* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static og* egp(og* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static oh* egq(oh* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static oj* egr(oj* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ok* egs(ok* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static om* egt(om* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static ow* ehb(ow* self)
	{
		*(int*)self = 0;
		return self;
	}

	/// <summary>
	/// Copy-constructs a char* slot by copying the pointer value from e. A null slot address is
	/// skipped.
	/// </summary>
	internal unsafe static void ehd(kf* self, char** ptr, char** e)
	{
		if (ptr != null)
		{
			*(int*)ptr = *(int*)e;
		}
	}

	/// <summary>
	/// Copy-constructs a three-float element in place. Both branches set constructed, so the
	/// finally block deletes only if the copy itself throws before the flag is set.
	/// </summary>
	internal unsafe static void ehh(op* self, bz* ptr, bz* e)
	{
		bz* target = ptr;
		bool constructed = false;
		try
		{
			if (ptr == null)
			{
				constructed = true;
			}
			else
			{
				*(float*)ptr = *(float*)e;
				*(float*)((byte*)ptr + 4L) = *(float*)((byte*)e + 4L);
				*(float*)((byte*)ptr + 8L) = *(float*)((byte*)e + 8L);
				constructed = true;
			}
		}
		finally
		{
			if (!constructed)
			{
				delete((void*)target, (void*)ptr);
			}
		}
	}

	internal unsafe static void ehi(op* self, bz* ptr)
	{
	}

	/// <summary>
	/// Same as ehh, but for two-float elements.
	/// </summary>
	internal unsafe static void ehl(os* self, ga* ptr, ga* e)
	{
		ga* target = ptr;
		bool constructed = false;
		try
		{
			if (ptr == null)
			{
				constructed = true;
			}
			else
			{
				*(float*)ptr = *(float*)e;
				*(float*)((byte*)ptr + 4L) = *(float*)((byte*)e + 4L);
				constructed = true;
			}
		}
		finally
		{
			if (!constructed)
			{
				delete((void*)target, (void*)ptr);
			}
		}
	}

	internal unsafe static void ehm(os* self, ga* ptr)
	{
	}

	internal unsafe static float ehs(float* value)
	{
		float result;
		if (*value < 0f)
		{
			result = -*value;
		}
		else
		{
			result = *value;
		}
		return result;
	}

	/// <summary>
	/// Writes vector times scalar into self. Each component is read before that component is
	/// written, so self and vector may be the same object.
	/// </summary>
	internal unsafe static bz* eht(bz* self, float scalar, bz* vector)
	{
		*(float*)self = (float)((double)(*(float*)vector) * (double)scalar);
		*(float*)((byte*)self + 4L) = (float)((double)(*(float*)((byte*)vector + 4L)) * (double)scalar);
		*(float*)((byte*)self + 8L) = (float)((double)(*(float*)((byte*)vector + 8L)) * (double)scalar);
		return self;
	}

	internal unsafe static void ehu(char* pBuff, char* pszFixedBuffer, int nFixedBufferLength)
	{
		// Frees only when the buffer is not the inline one, as eba does.
		if (pBuff != pszFixedBuffer)
		{
			free((void*)pBuff);
		}
	}

	/// <summary>
	/// Resizes a wide-character buffer that is either the caller's inline array of
	/// nFixedBufferLength characters or a heap block. Bad arguments raise E_INVALIDARG through eie.
	/// </summary>
	internal unsafe static void ehv(char** ppBuff, int nLength, char* pszFixedBuffer, int nFixedBufferLength)
	{
		if (ppBuff == null)
		{
			eie(-2147024809);
		}
		if (nLength < 0)
		{
			eie(-2147024809);
		}
		if (pszFixedBuffer == null)
		{
			eie(-2147024809);
		}
		uint buffer = (uint)(*(int*)ppBuff);
		// When the buffer is on the heap, a larger size reallocates it with _recalloc. A size that
		// fits inline frees the heap block and switches back to inline storage. For example, 200
		// goes to the heap, and a later 50 returns to the inline buffer.
		if ((int)buffer != (int)pszFixedBuffer)
		{
			if (nLength > nFixedBufferLength)
			{
				char* reallocated = (char*)_recalloc(buffer, (uint)nLength, 2u);
				if (reallocated == null)
				{
					eie(-2147024882);
				}
				*(int*)ppBuff = (int)reallocated;
			}
			else
			{
				free(buffer);
				*(int*)ppBuff = (int)pszFixedBuffer;
			}
		}
		else if (nLength > nFixedBufferLength)
		{
			*(int*)ppBuff = (int)calloc((uint)nLength, 2u);
		}
		else
		{
			*(int*)ppBuff = (int)pszFixedBuffer;
		}
		// Catches a failed calloc, raising the out-of-memory HRESULT.
		if (*(int*)ppBuff == 0)
		{
			eie(-2147024882);
		}
	}

	internal static int HRESULT_FROM_WIN32(uint x)
	{
		uint result;
		// Values that are zero or negative as an int are already HRESULTs and pass through
		// unchanged. Otherwise the low 16 bits are combined with 0x80070000, so 5 becomes
		// 0x80070005 and 122 becomes 0x8007007A.
		if ((int)x <= 0)
		{
			result = x;
		}
		else
		{
			result = ((x & 65535u) | 2147942400u);
		}
		return (int)result;
	}

	internal static void ehx()
	{
		uint x = GetLastError();
		uint hr;
		// Same mapping as HRESULT_FROM_WIN32. A last error of 0 gives hr 0, which still reaches
		// AfxThrowOleException.
		if ((int)x <= 0)
		{
			hr = x;
		}
		else
		{
			hr = ((x & 65535u) | 2147942400u);
		}
		eie((int)hr);
	}

	internal static float sqrt(float _X)
	{
		return (float)System.Math.Sqrt((double)_X);
	}

	internal unsafe static IUnknown* ehy(mu* self)
	{
		return (IUnknown*)(*(int*)self);
	}

	internal unsafe static IUnknown** ehz(mu* self)
	{
		return (IUnknown**)self;
	}

	internal unsafe static mu* eib(mu* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal unsafe static oy* eid(oy* self)
	{
		*(int*)self = 0;
		return self;
	}

	internal static void eie(int hr)
	{
		// The out-of-memory HRESULT becomes an MFC memory exception; every other code becomes an
		// OLE exception carrying hr.
		if (hr == -2147024882)
		{
			AfxThrowMemoryException();
		}
		AfxThrowOleException(hr);
	}

	internal static uint eif(uint x)
	{
		uint result;
		// The unsigned subtraction selects only 65–90 (ASCII 'A'–'Z'), because smaller values wrap
		// to large numbers. For example, 67 ('C') becomes 99 ('c'), and anything else is returned
		// unchanged.
		if (x - 65u <= 25u)
		{
			result = x + 32u;
		}
		else
		{
			result = x;
		}
		return result;
	}

	internal unsafe static SkpOptionsManager* eig(SkpOptionsManager* self)
	{
		return self;
	}

	internal unsafe static void eih(SkpOptionsManager* self)
	{
	}

	internal unsafe static void eii(SkpOptionsManager* self)
	{
		*(int*)self = 0;
	}

	internal unsafe static uint eio(CTransformStack* self)
	{
		return (uint)(*(int*)((byte*)self + 8L));
	}

	internal unsafe static void eip(CTransformStack* self)
	{
		// Removes the top element when the stack is not empty. CTransformStack is treated as an oz
		// array with its count at offset 8.
		uint count = (uint)(*(int*)((byte*)self + 8L));
		if (count > 0u)
		{
			eiv((oz*)self, count - 1u, 1);
		}
	}

	internal unsafe static void eis(oz* self, cb* element)
	{
		// Passes the current count as the position, so eiw receives the element to place at the
		// end. Elements are 64 bytes each.
		eiw(self, element, (uint)(*(int*)((byte*)self + 8L)));
	}

	internal unsafe static cb* eit(oz* self)
	{
		// Address of the last element, data + count·64 − 64. It is only meaningful when the count
		// is at least 1.
		return (cb*)(*(int*)self + *(int*)((byte*)self + 8L) * 64 - 64);
	}

	internal unsafe static uint eiu(oz* self)
	{
		return (uint)(*(int*)((byte*)self + 8L));
	}

	/// <summary>
	/// Removes count elements starting at index, clamping count to what remains. An index past the
	/// end, or a count below 1, changes nothing.
	/// </summary>
	internal unsafe static void eiv(oz* self, uint index, int count)
	{
		uint size = (uint)(*(int*)((byte*)self + 8L));
		if (index < size && count >= 1)
		{
			if ((uint)(count + (int)index) > size)
			{
				count = (int)(size - index);
			}
			// Later elements are shifted down by count through cvx, called with the destination
			// slot first and then the source. For example, size 5, index 1 and count 2 move slot 3
			// to 1 and slot 4 to 2, leaving size 3. Size 5, index 1 and count 10 clamp to 4, shift
			// nothing and leave size 1.
			uint source = (uint)count + index;
			if (source < size)
			{
				cb* allocator = (cb*)((byte*)self + 12L);
				int sourceOffset = (int)source * 64;
				int targetOffset = ((int)source - count) * 64;
				do
				{
					int data = *(int*)self;
					cvx((gx*)allocator, targetOffset + data, sourceOffset + data);
					source += 1u;
					sourceOffset += 64;
					targetOffset += 64;
				}
				while (source < (uint)(*(int*)((byte*)self + 8L)));
			}
			*(int*)((byte*)self + 8L) -= count;
		}
	}

	internal unsafe static Relations* eiz(GraphicObjectGeneral* self)
	{
		return (Relations*)(*(int*)((byte*)self + 200L));
	}

	internal unsafe static void ejc(CHelperObject* self, bool isMultiScale)
	{
		// The flag at offset 91 changes only while the mode at offset 156 is −1. After ejl stores
		// any other mode, calls to ejc are ignored.
		if (*(int*)((byte*)self + 156L) == -1)
		{
			*(bool*)((byte*)self + 91L) = isMultiScale;
		}
	}

	internal unsafe static bool ejd(CHelperObject* self)
	{
		return *((byte*)self + 91L) != 0;
	}

	internal unsafe static void eje(CHelperObject* self, int* x, int* y)
	{
		*x = *(int*)self;
		*y = *(int*)((byte*)self + 4L);
	}

	/// <summary>
	/// Deletes the clip stored at offset 96 before storing clipToSet, so the object keeps the only
	/// reference to its clip.
	/// </summary>
	internal unsafe static void ejf(CHelperObject* self, ch* clipToSet)
	{
		uint clip = (uint)(*(int*)((byte*)self + 96L));
		if (clip != 0u)
		{
			delete(clip);
		}
		*(int*)((byte*)self + 96L) = (int)clipToSet;
	}

	internal unsafe static void ejg(CHelperObject* self, bool isVisible)
	{
		*(bool*)((byte*)self + 84L) = isVisible;
		// Hiding also clears the flag at offset 85 that eji reports.
		if (!isVisible)
		{
			*((byte*)self + 85L) = 0;
		}
	}

	internal unsafe static bool ejh(CHelperObject* self)
	{
		return *((byte*)self + 84L) != 0;
	}

	internal unsafe static bool eji(CHelperObject* self)
	{
		return *((byte*)self + 85L) != 0;
	}

	internal unsafe static void ejj(CHelperObject* self, bool frozen)
	{
		*(bool*)((byte*)self + 92L) = frozen;
	}

	internal unsafe static bool ejk(CHelperObject* self)
	{
		return *((byte*)self + 92L) != 0;
	}

	/// <summary>
	/// Stores the mode, clears the flag at offset 85 and, if a node is held at offset 60, passes it
	/// to fmf before zeroing offsets 60 and 32.
	/// </summary>
	internal unsafe static void ejl(CHelperObject* self, IrrlichtTempMode mode)
	{
		*(int*)((byte*)self + 156L) = (int)mode;
		*((byte*)self + 85L) = 0;
		uint node;
		if ((node = (uint)(*(int*)((byte*)self + 60L))) != 0u)
		{
			fmf(node);
			*(int*)((byte*)self + 60L) = 0;
			*(int*)((byte*)self + 32L) = 0;
		}
	}

	/// <summary>
	/// Hit-tests only when visible, and in that case it reads the clip at offset 96 without a null
	/// check. The point must lie within the clip's width (offset 8 − offset 0) and height (offset
	/// 12 − offset 4).
	/// </summary>
	internal unsafe static bool ejm(CHelperObject* self, int hitX, int hitY)
	{
		if (*((byte*)self + 84L) != 0)
		{
			ch* clip = (ch*)(*(int*)((byte*)self + 96L));
			if (hitY <= *(int*)((byte*)clip + 12L) - *(int*)((byte*)clip + 4L) && hitX <= *(int*)((byte*)clip + 8L) - *(int*)clip)
			{
				// Accepts a plus-shaped area around the position stored at offsets 0 and 4: a
				// horizontal arm with |dx| < 17 and |dy| < 8, or a vertical arm with |dy| < 17 and
				// |dx| < 8. At (100,100), the hit (115,105) is accepted, while (110,110) misses
				// both arms.
				int offsetX = hitX - *(int*)self;
				int offsetY = hitY - *(int*)((byte*)self + 4L);
				int distanceX = System.Math.Abs(offsetX);
				if (distanceX < 17 && System.Math.Abs(offsetY) < 8)
				{
					return true;
				}
				if (System.Math.Abs(offsetY) < 17 && distanceX < 8)
				{
					return true;
				}
				return false;
			}
		}
		return false;
	}

	/// <summary>
	/// Stores rotate, scale, lock and move at offsets 86, 87, 88 and 89. ejo rewrites only the
	/// scale flag at 87.
	/// </summary>
	internal unsafe static void ejn(CHelperObject* self, bool move, bool rotate, bool scale, bool @lock)
	{
		*(bool*)((byte*)self + 89L) = move;
		*(bool*)((byte*)self + 86L) = rotate;
		*(bool*)((byte*)self + 87L) = scale;
		*(bool*)((byte*)self + 88L) = @lock;
	}

	internal unsafe static void ejo(CHelperObject* self, bool allowed)
	{
		*(bool*)((byte*)self + 87L) = allowed;
	}

	internal unsafe static void ejp(CCameraWidget* self, bool visible)
	{
		*(bool*)((byte*)self + 8L) = visible;
	}

	internal unsafe static void ejq(CCameraWidget* self, bool on)
	{
		*(bool*)((byte*)self + 10L) = on;
	}

	internal unsafe static bool ejr(CCameraWidget* self)
	{
		return *((byte*)self + 10L) != 0;
	}

	internal unsafe static void ejs(CCameraWidget* self, bool on)
	{
		*(bool*)((byte*)self + 11L) = on;
	}

	internal unsafe static bool ejt(CCameraWidget* self)
	{
		return *((byte*)self + 11L) != 0;
	}

	internal unsafe static void eju(CCameraWidget* self, ch* clip)
	{
		// Deletes the clip previously stored at offset 124 before storing the new one.
		uint previousClip = (uint)(*(int*)((byte*)self + 124L));
		if (previousClip != 0u)
		{
			delete(previousClip);
		}
		*(int*)((byte*)self + 124L) = (int)clip;
	}

	internal unsafe static SNodeItemsChanged* dfp(SNodeItemsChanged* self, int nI, int w)
	{
		*(int*)self = nI;
		*(int*)((byte*)self + 4L) = w;
		return self;
	}
}
