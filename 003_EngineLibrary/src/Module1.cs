internal partial class Module1 {
/// <summary>
/// Native release routine. cas, cav, cbc, cdw, cbu and ceo pass blocks to it. The two-argument
/// delete further down is a separate managed overload that does nothing.
/// </summary>
[System.Runtime.InteropServices.DllImport("", EntryPoint="", SetLastError=true, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Unmanaged), System.Security.SuppressUnmanagedCodeSecurity]
internal static  extern unsafe void delete(void *p0) ;
/// <summary>
/// Reads the 32-bit integer at byte offset 8 of the relation and casts it to RELATION_TYPE. No
/// range check is made, so any stored integer comes back as an enum value.
/// </summary>
internal static unsafe irr.scene.RELATION_TYPE byi(irr.scene.RelationBase *a) {
    return (irr.scene.RELATION_TYPE)*(int*)((byte*)a + 8) ;
}

/// <summary>
/// Pointers in these layouts are stored as 32-bit integers, so this and the other pointer getters
/// only work with 32-bit addresses. This one returns the value at offset 4 as the relation's
/// graphic object.
/// </summary>
internal static unsafe irr.scene.GraphicObjectGeneral *byj(irr.scene.RelationBase *a) {
    return (irr.scene.GraphicObjectGeneral *)*(int*)((byte*)a + 4) ;
}

internal static unsafe irr.scene.ISceneNode *byk(irr.scene.RelationBase *a) {
    return (irr.scene.ISceneNode *)0;
}

/// <summary>
/// Returns the scene node pointer stored at offset 12 of a RelationUSN.
/// </summary>
internal static unsafe irr.scene.ISceneNode *byn(irr.scene.RelationUSN *a) {
    return (irr.scene.ISceneNode *)*(int*)((byte*)a + 12) ;
}

/// <summary>
/// Returns the 32-bit integer at offset 4 of a Relations block.
/// </summary>
internal static unsafe int byv(irr.scene.Relations *a) {
    return *(int*)((byte*)a + 4) ;
}

internal static unsafe void bzb(irr.scene.GraphicObjectGeneral *a) {}

/// <summary>
/// Stores the layer at offset 12, and bzd reads it back. The uint is kept bit-for-bit in an int
/// slot, so 4294967295 is stored as -1 and bzd still returns 4294967295.
/// </summary>
internal static unsafe void bzc(irr.scene.GraphicObjectGeneral *a, uint layer) {
    *(int*)((byte*)a + 12) = (int)layer ;
}

internal static unsafe uint bzd(irr.scene.GraphicObjectGeneral *a) {
    return (uint)*(int*)((byte*)a + 12) ;
}

/// <summary>
/// Same store/read pattern as bzc and bzd, but for the index at offset 16, which bzf reads.
/// </summary>
internal static unsafe void bze(irr.scene.GraphicObjectGeneral *a, uint index) {
    *(int*)((byte*)a + 16) = (int)index ;
}

internal static unsafe uint bzf(irr.scene.GraphicObjectGeneral *a) {
    return (uint)*(int*)((byte*)a + 16) ;
}

/// <summary>
/// Stores the object type as an int at offset 20. bzh casts it back without checking it against the
/// enum's members.
/// </summary>
internal static unsafe void bzg(irr.scene.GraphicObjectGeneral *a, EDT_GO_TYPE got) {
    *(int*)((byte*)a + 20) = (int)got ;
}

internal static unsafe EDT_GO_TYPE bzh(irr.scene.GraphicObjectGeneral *a) {
    return (EDT_GO_TYPE)*(int*)((byte*)a + 20) ;
}
/// <summary>
/// Changes the visibility byte at offset 213 and reports whether it actually changed. If the flag
/// is already 1 and true is passed, it returns false and writes nothing. Passing false then writes
/// 0 and returns true.
/// </summary>
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static unsafe bool bzi(irr.scene.GraphicObjectGeneral *a, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool _visible) {
    // The comparison is against exactly 1 or 0, so a stored byte such as 2 counts as different
    // from true: it gets rewritten and the method reports a change.
    if (*(byte*)((byte*)a + 213) == (_visible ? 1 : 0)) {
        return false;
    }
    *(bool*)((byte*)a + 213) = _visible ;
    return true;
}
/// <summary>
/// Reads the same byte that bzi writes; any nonzero value counts as visible.
/// </summary>
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static unsafe bool bzj(irr.scene.GraphicObjectGeneral *a) {
    return *(byte*)((byte*)a + 213) != 0 ;
}

/// <summary>
/// Returns the scene node pointer held at offset 192.
/// </summary>
internal static unsafe irr.scene.ISceneNode *bzk(irr.scene.GraphicObjectGeneral *a) {
    return (irr.scene.ISceneNode *)*(int*)((byte*)a + 192) ;
}

/// <summary>
/// Returns the video driver pointer held at offset 196.
/// </summary>
internal static unsafe irr.video.IVideoDriver *bzl(irr.scene.GraphicObjectGeneral *a) {
    return (irr.video.IVideoDriver *)*(int*)((byte*)a + 196) ;
}

/// <summary>
/// Overwrites the three position floats at offsets 40, 44 and 48. bzp offsets them, and bzr copies
/// them out.
/// </summary>
internal static unsafe void bzo(irr.scene.GraphicObjectGeneral *a, irr.core.bz *position) {
    *(float*)((byte*)a + 40) = *(float*)position ;
    *(float*)((byte*)a + 40 + 4) = *(float*)((byte*)position + 4) ;
    *(float*)((byte*)a + 40 + 8) = *(float*)((byte*)position + 8) ;
}

/// <summary>
/// Adds the delta to the stored position component by component. For example, (1,2,3) plus
/// (0.5,0,-1) becomes (1.5,2,2).
/// </summary>
internal static unsafe void bzp(irr.scene.GraphicObjectGeneral *a, irr.core.bz *diff_pos) {
    *(float*)((byte*)a + 40) = *(float*)((byte*)a + 40) + *(float*)diff_pos ;
    *(float*)((byte*)a + 40 + 4) = *(float*)((byte*)diff_pos + 4) + *(float*)((byte*)a + 40 + 4) ;
    *(float*)((byte*)a + 40 + 8) = *(float*)((byte*)diff_pos + 8) + *(float*)((byte*)a + 40 + 8) ;
}

/// <summary>
/// Copies the position into caller-owned storage b and returns b, so the call can be used inside an
/// expression without allocating.
/// </summary>
internal static unsafe irr.core.bz *bzr(irr.scene.GraphicObjectGeneral *a, irr.core.bz *b) {
    *(float*)b = *(float*)((byte*)a + 40) ;
    *(float*)((byte*)b + 4) = *(float*)((byte*)a + 40 + 4) ;
    *(float*)((byte*)b + 8) = *(float*)((byte*)a + 40 + 8) ;
    return b;
}

/// <summary>
/// Rotation occupies offsets 52 to 60, and bzt reads it back the same way.
/// </summary>
internal static unsafe void bzs(irr.scene.GraphicObjectGeneral *a, irr.core.bz *rotation) {
    *(float*)((byte*)a + 52) = *(float*)rotation ;
    *(float*)((byte*)a + 52 + 4) = *(float*)((byte*)rotation + 4) ;
    *(float*)((byte*)a + 52 + 8) = *(float*)((byte*)rotation + 8) ;
}

internal static unsafe irr.core.bz *bzt(irr.scene.GraphicObjectGeneral *a, irr.core.bz *b) {
    *(float*)b = *(float*)((byte*)a + 52) ;
    *(float*)((byte*)b + 4) = *(float*)((byte*)a + 52 + 4) ;
    *(float*)((byte*)b + 8) = *(float*)((byte*)a + 52 + 8) ;
    return b;
}

/// <summary>
/// Scale occupies offsets 64 to 72, and bzv reads it back.
/// </summary>
internal static unsafe void bzu(irr.scene.GraphicObjectGeneral *a, irr.core.bz *scale) {
    *(float*)((byte*)a + 64) = *(float*)scale ;
    *(float*)((byte*)a + 64 + 4) = *(float*)((byte*)scale + 4) ;
    *(float*)((byte*)a + 64 + 8) = *(float*)((byte*)scale + 8) ;
}

internal static unsafe irr.core.bz *bzv(irr.scene.GraphicObjectGeneral *a, irr.core.bz *b) {
    *(float*)b = *(float*)((byte*)a + 64) ;
    *(float*)((byte*)b + 4) = *(float*)((byte*)a + 64 + 4) ;
    *(float*)((byte*)b + 8) = *(float*)((byte*)a + 64 + 8) ;
    return b;
}

/// <summary>
/// Copies the six-float box at offset 140. The first three floats are the minimum corner and the
/// next three the maximum, which is the order cez relies on.
/// </summary>
internal static unsafe irr.core.ca *bzy(irr.scene.GraphicObjectGeneral *a, irr.core.ca *b) {
    *(float*)b = *(float*)((byte*)a + 140) ;
    *(float*)((byte*)b + 4) = *(float*)((byte*)a + 140 + 4) ;
    *(float*)((byte*)b + 8) = *(float*)((byte*)a + 140 + 8) ;
    *(float*)((byte*)b + 12) = *(float*)((byte*)a + 140 + 12) ;
    *(float*)((byte*)b + 12 + 4) = *(float*)((byte*)a + 140 + 12 + 4) ;
    *(float*)((byte*)b + 12 + 8) = *(float*)((byte*)a + 140 + 12 + 8) ;
    return b;
}

/// <summary>
/// Writes a one-byte flag at offset 212, right before the visibility byte at 213, so it never
/// overlaps that flag.
/// </summary>
internal static unsafe void bzz(irr.scene.GraphicObjectGeneral *a, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool state) {
    *(bool*)((byte*)a + 212) = state ;
}

/// <summary>
/// Replaces the stored box at offset 140 outright. cab, by contrast, only widens it.
/// </summary>
internal static unsafe void caa(irr.scene.GraphicObjectGeneral *a, irr.core.ca *bb) {
    *(float*)((byte*)a + 140) = *(float*)bb ;
    *(float*)((byte*)a + 140 + 4) = *(float*)((byte*)bb + 4) ;
    *(float*)((byte*)a + 140 + 8) = *(float*)((byte*)bb + 8) ;
    *(float*)((byte*)a + 140 + 12) = *(float*)((byte*)bb + 12) ;
    *(float*)((byte*)a + 140 + 12 + 4) = *(float*)((byte*)bb + 12 + 4) ;
    *(float*)((byte*)a + 140 + 12 + 8) = *(float*)((byte*)bb + 12 + 8) ;
}

/// <summary>
/// Widens the stored box so it also encloses bb, by feeding both of bb's corners to cez. With a
/// stored box (0,0,0)-(1,1,1) and bb (-1,0.5,0)-(2,0.5,0.5), the result is (-1,0,0)-(2,1,1).
/// </summary>
internal static unsafe void cab(irr.scene.GraphicObjectGeneral *a, irr.core.ca *bb) {
    irr.core.ca *b;

    b = (irr.core.ca *)((byte*)a + 140);
    // Which corner goes first does not affect the result, because each cez call only moves the
    // bounds outward.
    cez(b, *(float*)((byte*)bb + 12), *(float*)((byte*)bb + 12 + 4), *(float*)((byte*)bb + 12 + 8)) ;
    cez(b, *(float*)bb, *(float*)((byte*)bb + 4), *(float*)((byte*)bb + 8)) ;
}

/// <summary>
/// Grows the stored box just enough to contain the point pt.
/// </summary>
internal static unsafe void cac(irr.scene.GraphicObjectGeneral *a, irr.core.bz *pt) {
    cez((irr.core.ca *)((byte*)a + 140), *(float*)pt, *(float*)((byte*)pt + 4), *(float*)((byte*)pt + 8)) ;
}

/// <summary>
/// Returns the mesh pointer kept at offset 188, which cae sets. cae narrows the pointer to 32 bits
/// when storing it.
/// </summary>
internal static unsafe irr.scene.IMesh *cad(irr.scene.GraphicObjectGeneral *a) {
    return (irr.scene.IMesh *)*(int*)((byte*)a + 188) ;
}

internal static unsafe void cae(irr.scene.GraphicObjectGeneral *a, irr.scene.IMesh *mesh) {
    *(int*)((byte*)a + 188) = (int)mesh ;
}

/// <summary>
/// Offset 172 is the count field (offset 8) of the array embedded at offset 164, the same field cbr
/// reads on a standalone array.
/// </summary>
internal static unsafe uint cai(irr.scene.GraphicObjectGeneral *a) {
    return (uint)*(int*)((byte*)a + 172) ;
}

/// <summary>
/// Copies element index of the embedded array into b. Elements are 36 bytes, so index 2 starts 72
/// bytes past the data pointer at offset 164. The index must be below the count cai returns,
/// because it is not checked here.
/// </summary>
internal static unsafe irr.core.cd *caj(irr.scene.GraphicObjectGeneral *a, irr.core.cd *b, uint index) {
    irr.core.cd *v1;

    v1 = (irr.core.cd *)b;
    cat(v1, (irr.core.cd *)((int)(index * 36) + *(int*)((byte*)a + 164))) ;
    return v1;
}

/// <summary>
/// Passes the embedded array that caj and cai read, at offset 164, to cbo.
/// </summary>
internal static unsafe void cam(irr.scene.GraphicObjectGeneral *a) {
    cbo((irr.core.cc *)((byte*)a + 164)) ;
}
/// <summary>
/// Passes the 32-bit value at offset 200, together with _usn, to bys and returns its answer. cao
/// does the same with offset 204.
/// </summary>
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static unsafe bool can(irr.scene.GraphicObjectGeneral *a, irr.scene.CUniversalSceneNode *_usn) {
    return bys(*(int*)((byte*)a + 200), _usn) ;
}
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static unsafe bool cao(irr.scene.GraphicObjectGeneral *a, irr.scene.CUniversalSceneNode *_usn) {
    return bys(*(int*)((byte*)a + 204), _usn) ;
}

/// <summary>
/// Runs byp on the object, then frees its memory only when bit 0 of b is set. With b=1 the block is
/// released; with b=0 only byp runs. The same address is returned in both cases, but after freeing
/// it must not be dereferenced.
/// </summary>
internal static unsafe void *cas(irr.scene.Relations *a, uint b) {
    byp(a) ;
    if ((b & 1) != 0) {
        delete((void *)a) ;
    }
    return (void *)a;
}

/// <summary>
/// Copies all nine floats (three 12-byte vectors) from b to a and returns a. ccf is identical.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe irr.core.cd *cat(irr.core.cd *a, irr.core.cd *b) {
    *(float*)a = *(float*)b ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8) ;
    *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12) ;
    *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)b + 12 + 4) ;
    *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)b + 12 + 8) ;
    *(float*)((byte*)a + 24) = *(float*)((byte*)b + 24) ;
    *(float*)((byte*)a + 24 + 4) = *(float*)((byte*)b + 24 + 4) ;
    *(float*)((byte*)a + 24 + 8) = *(float*)((byte*)b + 24 + 8) ;
    return a;
}

/// <summary>
/// Same pattern as cas, but cleanup runs through cau, and bit 0 of b again decides whether the
/// block is freed.
/// </summary>
internal static unsafe void *cav(ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject *a, uint b) {
    cau(a) ;
    if ((b & 1) != 0) {
        delete((void *)a) ;
    }
    return (void *)a;
}

/// <summary>
/// Zeroes all eight 32-bit fields from offset 0 to 28. This gives null pointers at 0, 4, 8 and 24
/// and zero counts at 12 and 28, so a later cbc frees nothing.
/// </summary>
internal static unsafe EngineLibrary.Params *cbb(EngineLibrary.Params *a) {
    *(int*)a = 0 ;
    *(int*)((byte*)a + 4) = 0 ;
    *(int*)((byte*)a + 8) = 0 ;
    *(int*)((byte*)a + 24) = 0 ;
    *(uint*)((byte*)a + 28) = 0 ;
    *(uint*)((byte*)a + 20) = 0 ;
    *(uint*)((byte*)a + 16) = 0 ;
    *(int*)((byte*)a + 12) = 0 ;
    return a;
}

/// <summary>
/// Releases what a Params block owns. The array at offset 0 holds string pointers (count at 12);
/// each is freed with SysFreeString, then the array itself with fmf. Blocks at 4 and 8 go to fmf.
/// The array at 24 holds object pointers (count at 28); each non-null one is cleaned with cau and
/// deleted, then the array is freed. The fields keep their old addresses afterward, so cbb must run
/// before the block is reused.
/// </summary>
internal static unsafe void cbc(EngineLibrary.Params *a) {
    uint v1;
    ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject **v2;
    char **v3;
    char **v4;
    ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject *v5;
    ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject **v6;
    int v7;

    v1 = *(uint*)a;
    if (v1 != 0) {
        // The end pointer is base plus count times 4. With count 3 at base B, the loop visits B,
        // B+4 and B+8 and stops at B+12.
        v4 = (char **)(*(int*)((byte*)a + 12) * 4 + (int)v1);
        v3 = (char **)v1;
        // This guard matters because a do/while always runs once. With a zero count, start equals
        // end and no string is freed.
        if ((uint)v3 < (uint)v4) {
            do {
                SysFreeString((char *)*(int*)v3) ;
                v3 = (char **)((byte*)v3 + 4);
            } while ((uint)v3 < (uint)v4);
        }
        fmf((void *)*(uint*)a) ;
    }
    if (*(uint*)((byte*)a + 4) != 0) {
        fmf((void *)*(uint*)((byte*)a + 4)) ;
    }
    if (*(uint*)((byte*)a + 8) != 0) {
        fmf((void *)*(uint*)((byte*)a + 8)) ;
    }
    if (*(uint*)((byte*)a + 24) != 0) {
        v7 = *(int*)((byte*)a + 24);
        // The object array is bounded the same way, using the count at offset 28.
        v2 = (ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject **)(*(int*)((byte*)a + 28) * 4 + v7);
        v6 = (ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject **)v7;
        if ((uint)v6 < (uint)v2) {
            do {
                v5 = (ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject *)*(int*)v6;
                // Null slots are skipped, so a partly filled array is still released correctly.
                if (v5 != null) {
                    cau(v5) ;
                    delete((void *)v5) ;
                }
                v6 = (ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject **)((byte*)v6 + 4);
            } while ((uint)v6 < (uint)v2);
        }
        fmf((void *)*(uint*)((byte*)a + 24)) ;
    }
}

/// <summary>
/// Returns the 32-bit integer at offset 8.
/// </summary>
internal static unsafe int cbe(EngineLibrary.CUCommandResultStrings *a) {
    return *(int*)((byte*)a + 8) ;
}

/// <summary>
/// Adds other into a in place and returns a. Passing the same vector for both arguments doubles it,
/// because each component is read before it is written.
/// </summary>
internal static unsafe irr.core.bz *cbj(irr.core.bz *a, irr.core.bz *other) {
    irr.core.bz *v1;

    v1 = (irr.core.bz *)a;
    *(float*)a = *(float*)other + *(float*)a ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)other + 4) + *(float*)((byte*)a + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)other + 8) + *(float*)((byte*)a + 8) ;
    return v1;
}

/// <summary>
/// First puts a into the empty state cea leaves: field 20 set to 7, length 0, first character 0.
/// Only then does it call cdl with _Right. Without this, the offset-20 check in cdy and cea would
/// read uninitialized bytes when choosing the buffer.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe std.cf *cbk(std.cf *a, std.cf *_Right) {
    std.cf *v1;

    v1 = (std.cf *)a;
    *(uint*)((byte*)a + 20) = 7 ;
    *(uint*)((byte*)a + 16) = 0 ;
    *(short*)a = 0 ;
    // 4294967295 is uint.MaxValue, passed unchanged to cdl as its last argument.
    cdl(a, _Right, 0, 4294967295) ;
    return v1;
}

/// <summary>
/// Passes the current element count from offset 8 to cca as the position argument.
/// </summary>
internal static unsafe void cbn(irr.core.cc *a, irr.core.cd *element) {
    cca(a, element, *(uint*)((byte*)a + 8)) ;
}

/// <summary>
/// Returns a pointer into the array rather than a copy, so writes through it change the element.
/// Index 1 lands 36 bytes past the data pointer at offset 0.
/// </summary>
internal static unsafe irr.core.cd *cbq(irr.core.cc *a, uint index) {
    return (irr.core.cd *)((int)(index * 36) + *(int*)a) ;
}

/// <summary>
/// Element count stored at offset 8.
/// </summary>
internal static unsafe uint cbr(irr.core.cc *a) {
    return (uint)*(int*)((byte*)a + 8) ;
}

internal static unsafe void *cbt(irr.core.cs *a, uint cnt) {
    return @new(cnt) ;
}

internal static unsafe void cbu(irr.core.cs *a, void *ptr) {
    delete(ptr) ;
}

/// <summary>
/// Builds a nine-float element from three vectors: v1 fills offsets 0 to 8, v2 offsets 12 to 20,
/// and v3 offsets 24 to 32.
/// </summary>
internal static unsafe irr.core.cd *cat(irr.core.cd *a, irr.core.bz *v1, irr.core.bz *v2, irr.core.bz *v3) {
    irr.core.cd *v4;

    v4 = (irr.core.cd *)a;
    *(float*)a = *(float*)v1 ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)v1 + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)v1 + 8) ;
    *(float*)((byte*)a + 12) = *(float*)v2 ;
    *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)v2 + 4) ;
    *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)v2 + 8) ;
    *(float*)((byte*)a + 24) = *(float*)v3 ;
    *(float*)((byte*)a + 24 + 4) = *(float*)((byte*)v3 + 4) ;
    *(float*)((byte*)a + 24 + 8) = *(float*)((byte*)v3 + 8) ;
    return v4;
}
/// <summary>
/// True only when the integer at offset 8 equals -1.
/// </summary>
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static unsafe bool cbv(EngineLibrary.da *a) {
    return -1 == *(int*)((byte*)a + 8) ;
}

internal static unsafe void ccd(irr.core.cs *a, irr.core.cd *ptr, irr.core.cd *e) {
    bool v1;
    irr.core.cd *v2;

    v1 = false;
    v2 = ptr;
    try {
        if (ptr != null) {
            cat(ptr, e) ;
        }
        v1 = true;
    } finally {
        if (v1 == false) {
            delete((void *)v2, (void *)ptr) ;
        }
    }
}

internal static unsafe void cce(irr.core.cs *a, irr.core.cd *ptr) {}

internal static unsafe irr.core.cd *ccf(irr.core.cd *a, irr.core.cd *b) {
    irr.core.cd *v1;

    v1 = (irr.core.cd *)a;
    *(float*)a = *(float*)b ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8) ;
    *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12) ;
    *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)b + 12 + 4) ;
    *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)b + 12 + 8) ;
    *(float*)((byte*)a + 24) = *(float*)((byte*)b + 24) ;
    *(float*)((byte*)a + 24 + 4) = *(float*)((byte*)b + 24 + 4) ;
    *(float*)((byte*)a + 24 + 8) = *(float*)((byte*)b + 24 + 8) ;
    return v1;
}

/// <summary>
/// Returns a unchanged; nothing is read from b. cdg and ceb do the same.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe std.dl *ccg(std.dl *a, std.dl *b) {
    return (std.dl *)a;
}

/// <summary>
/// Applies cfg with a to each corner of box in place, then calls cci. That makes min not greater
/// than max on every axis, whatever order the two cfg calls left the corners in.
/// </summary>
internal static unsafe void cch(irr.core.cb *a, irr.core.ca *box) {
    cfg(a, (irr.core.bz *)box) ;
    cfg(a, (irr.core.bz *)((byte*)box + 12)) ;
    cci(box) ;
}

/// <summary>
/// Swaps the min and max values on any axis where max is smaller. For example, (3,0,5)-(1,2,4)
/// becomes (1,0,4)-(3,2,5). Equal values, and NaN, whose comparisons are always false, are left
/// alone.
/// </summary>
internal static unsafe void cci(irr.core.ca *a) {
    float v1;

    if (*(float*)((byte*)a + 12) < *(float*)a) {
        v1 = *(float*)a;
        *(float*)a = *(float*)((byte*)a + 12) ;
        *(float*)((byte*)a + 12) = v1 ;
    }
    if (*(float*)((byte*)a + 4 + 12) < *(float*)((byte*)a + 4)) {
        v1 = *(float*)((byte*)a + 4);
        *(float*)((byte*)a + 4) = *(float*)((byte*)a + 4 + 12) ;
        *(float*)((byte*)a + 4 + 12) = v1 ;
    }
    if (*(float*)((byte*)a + 8 + 12) < *(float*)((byte*)a + 8)) {
        v1 = *(float*)((byte*)a + 8);
        *(float*)((byte*)a + 8) = *(float*)((byte*)a + 20) ;
        *(float*)((byte*)a + 20) = v1 ;
    }
}

/// <summary>
/// Each of these three helpers passes the object's exception part to fmg.
/// </summary>
internal static unsafe void ccp(std.ios_base.failure *a) {
    fmg((std.exception *)a) ;
}

internal static unsafe void ccs(std.system_error *a) {
    fmg((std.exception *)a) ;
}

internal static unsafe void ccv(std.runtime_error *a) {
    fmg((std.exception *)a) ;
}

/// <summary>
/// Copies the facet pointer from _Right into a and passes it to fma, so both locales refer to the
/// same facet object.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe std.locale *ccy(std.locale *a, std.locale *_Right) {
    std.locale *v1;
    std.locale.facet *v2;

    v1 = (std.locale *)a;
    v2 = (std.locale.facet *)*(int*)_Right;
    *(int*)a = (int)v2 ;
    fma(v2) ;
    return v1;
}

/// <summary>
/// Copies two floats from other into a and returns a.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe irr.core.ga *ccz(irr.core.ga *a, irr.core.ga *other) {
    irr.core.ga *v1;

    v1 = (irr.core.ga *)a;
    *(float*)a = *(float*)other ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)other + 4) ;
    return v1;
}

/// <summary>
/// Copies two ints from other into a. cdd is identical.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe irr.core.cj *cdb(irr.core.cj *a, irr.core.cj *other) {
    irr.core.cj *v1;

    v1 = (irr.core.cj *)a;
    *(int*)a = *(int*)other ;
    *(int*)((byte*)a + 4) = *(int*)((byte*)other + 4) ;
    return v1;
}

/// <summary>
/// Stores the four ints in order: x and y at offsets 0 and 4, then x2 and y2 at 8 and 12.
/// </summary>
internal static unsafe irr.core.ch *cdc(irr.core.ch *a, int x, int y, int x2, int y2) {
    irr.core.ch *v1;

    v1 = (irr.core.ch *)a;
    *(int*)a = x ;
    *(int*)((byte*)a + 4) = y ;
    *(int*)((byte*)a + 8) = x2 ;
    *(int*)((byte*)a + 8 + 4) = y2 ;
    return v1;
}

internal static unsafe irr.core.cj *cdd(irr.core.cj *a, irr.core.cj *other) {
    irr.core.cj *v1;

    v1 = (irr.core.cj *)a;
    *(int*)a = *(int*)other ;
    *(int*)((byte*)a + 4) = *(int*)((byte*)other + 4) ;
    return v1;
}

internal static unsafe irr.video.SColor *cde(irr.video.SColor *a) {
    return (irr.video.SColor *)a;
}

/// <summary>
/// Sets the two ints directly from nx and ny and returns a.
/// </summary>
internal static unsafe irr.core.cj *cdb(irr.core.cj *a, int nx, int ny) {
    irr.core.cj *v1;

    v1 = (irr.core.cj *)a;
    *(int*)a = nx ;
    *(int*)((byte*)a + 4) = ny ;
    return v1;
}

[System.Runtime.CompilerServices.SpecialName]
internal static unsafe std.gn *cdg(std.gn *a, std.gn *b) {
    return (std.gn *)a;
}

internal static unsafe std.gq *cdh(std.gq *a, std.gn *_Al) {
    return (std.gq *)a;
}

/// <summary>
/// _N counts 16-bit characters, so the byte count is _N shifted left by one; 5 characters become 10
/// bytes. memmove copies correctly even when the ranges overlap. cdj is identical.
/// </summary>
internal static unsafe char *wmemmove(char *_S1, char *_S2, uint _N) {
    return (char *)memmove((void *)_S1, (void *)_S2, _N << 1) ;
}

internal static unsafe char *cdj(char *_First1, char *_First2, uint _Count) {
    return (char *)memmove((void *)_First1, (void *)_First2, _Count << 1) ;
}

/// <summary>
/// Returns the constant 2147483647 without reading a. cdo returns one less.
/// </summary>
internal static unsafe uint cdn(std.gn *a) {
    return 2147483647;
}

internal static unsafe uint cdo(std.cf *a) {
    return 2147483646;
}

/// <summary>
/// Passes _Count to cdp with 0 as the second argument.
/// </summary>
internal static unsafe char *cdq(std.gn *a, uint _Count) {
    return cdp(_Count, 0) ;
}

internal static unsafe void cdu(std.gq *a) {}

/// <summary>
/// Frees _Ptr; the size argument is not used.
/// </summary>
internal static unsafe void cdw(std.gn *a, char *_Ptr, uint __unnamed001) {
    delete((void *)_Ptr) ;
}

internal static unsafe void cdx(char *_Left, char *_Right) {
    *(ushort*)_Left = *(ushort*)_Right ;
}

/// <summary>
/// Stores the new length at offset 16, then writes a zero character at index _Newsize in the active
/// buffer. When the field at offset 20 is 8 or more, that buffer is the heap block pointed to at
/// offset 0; otherwise it is the storage starting at a. With the inline buffer and a size of 3, the
/// zero lands at byte 6.
/// </summary>
internal static unsafe void cdy(std.cf *a, uint _Newsize) {
    char *v2;

    *(uint*)((byte*)a + 16) = _Newsize ;
    if (*(uint*)((byte*)a + 20) >= 8) {
        v2 = (char *)*(int*)a;
    } else {
        v2 = (char *)a;
    }
    *(short*)((byte*)v2 + _Newsize * 2) = 0 ;
}

/// <summary>
/// Frees the heap buffer only when the field at offset 20 is 8 or more, then restores the inline
/// empty state. Afterward, cdy's check selects the inline storage.
/// </summary>
internal static unsafe void cea(std.cf *a) {
    if (*(uint*)((byte*)a + 20) >= 8) {
        delete((void *)*(int*)a) ;
    }
    *(uint*)((byte*)a + 20) = 7 ;
    *(uint*)((byte*)a + 16) = 0 ;
    *(short*)a = 0 ;
}

[System.Runtime.CompilerServices.SpecialName]
internal static unsafe std.gs *ceb(std.gs *a, std.gs *b) {
    return (std.gs *)a;
}

/// <summary>
/// Returns the value at offset 8 minus one. A stored 0 wraps around to 4294967295.
/// </summary>
internal static unsafe uint cef(irr.core.cg *a) {
    return *(uint*)((byte*)a + 8) - 1;
}

/// <summary>
/// Placement form: returns _Where and ignores the size. Its pairing delete(void*, void*) releases
/// nothing.
/// </summary>
internal static unsafe void *@new(uint __unnamed000, void *_Where) {
    return _Where;
}

internal static unsafe void delete(void *a, void *b) {}

/// <summary>
/// Returns the pointer stored at offset 0 as a byte string.
/// </summary>
internal static unsafe sbyte *cej(irr.core.cg *a) {
    return (sbyte *)*(int*)(a);
}

internal static unsafe void ceo(irr.core.gz *a, void *ptr) {
    delete(ptr) ;
}

internal static unsafe void *ceq(irr.core.gz *a, uint cnt) {
    return @new(cnt) ;
}

/// <summary>
/// Address of float number index in the 16-float matrix. Index 13 is byte 52. fqi is identical, and
/// neither checks the range.
/// </summary>
internal static unsafe float *ces(irr.core.cb *a, uint index) {
    return (float*)((byte*)a + index * 4);
}

/// <summary>
/// Writes the translation into elements 12, 13 and 14 (bytes 48 to 56) and leaves the rest of the
/// matrix untouched.
/// </summary>
internal static unsafe irr.core.cb *ceu(irr.core.cb *a, irr.core.bz *translation) {
    *(float*)((byte*)a + 48) = *(float*)translation ;
    *(float*)((byte*)a + 48 + 4) = *(float*)((byte*)translation + 4) ;
    *(float*)((byte*)a + 48 + 8) = *(float*)((byte*)translation + 8) ;
    return (irr.core.cb *)a;
}

/// <summary>
/// Writes the scale only into diagonal elements 0, 5 and 10. Every other element keeps whatever was
/// already in the matrix.
/// </summary>
internal static unsafe irr.core.cb *cev(irr.core.cb *a, irr.core.bz *scale) {
    irr.core.cb *v1;

    v1 = (irr.core.cb *)a;
    *(float*)a = *(float*)scale ;
    *(float*)((byte*)a + 20) = *(float*)((byte*)scale + 4) ;
    *(float*)((byte*)a + 40) = *(float*)((byte*)scale + 8) ;
    return v1;
}

/// <summary>
/// Computes in double through System.Math and narrows to float. The angle is in radians. The cos,
/// sinf and sin helpers follow the same pattern.
/// </summary>
internal static float cosf(float _X) {
    return (float)System.Math.Cos(_X);
}

internal static float cos(float _X) {
    return (float)System.Math.Cos(_X);
}

internal static float sinf(float _X) {
    return (float)System.Math.Sin(_X);
}

internal static float sin(float _X) {
    return (float)System.Math.Sin(_X);
}

/// <summary>
/// Fills the upper 3x3 part of the matrix from three radian angles taken from rotation at offsets
/// 0, 4 and 8. It sets elements 0 to 2, 4 to 6 and 8 to 10, and leaves elements 3, 7, 11 and the
/// last row untouched. Shared products are computed once. With angles (0,0,0), every cosine is 1
/// and every sine is 0, so the block becomes the identity.
/// </summary>
internal static unsafe irr.core.cb *cew(irr.core.cb *a, irr.core.bz *rotation) {
    float v3;
    float v5;
    float v7;
    float v9;
    float v11;
    float v14;
    float v15;
    float v16;
    float v17;
    float v18;
    float v19;

    v19 = cosf(*(float*)rotation);
    v18 = sinf(*(float*)rotation);
    v17 = cosf(*(float*)((byte*)rotation + 4));
    v16 = sinf(*(float*)((byte*)rotation + 4));
    v15 = cosf(*(float*)((byte*)rotation + 8));
    v14 = sinf(*(float*)((byte*)rotation + 8));
    v11 = v16 * v18;
    v9 = v16 * v19;
    v7 = v17 * v18;
    v5 = v17 * v19;
    v3 = v11 * v14;
    *(float*)a = v15 * v17;
    *(float*)((byte*)a + 4) = v14;
    *(float*)((byte*)a + 8) = -(v15 * v16);
    *(float*)((byte*)a + 16) = v11 - v5 * v14;
    *(float*)((byte*)a + 20) = v15 * v19;
    *(float*)((byte*)a + 24) = v9 * v14 + v7;
    *(float*)((byte*)a + 32) = v7 * v14 + v9;
    *(float*)((byte*)a + 36) = -(v15 * v18);
    *(float*)((byte*)a + 40) = v5 - v3;
    return a;
}

/// <summary>
/// Writes a scaled by v into b, leaves a unchanged, and returns b. For example, (1,2,3) times 2
/// gives (2,4,6).
/// </summary>
internal static unsafe irr.core.bz *cex(irr.core.bz *a, irr.core.bz *b, float v) {
    *(float*)b = *(float*)a * v ;
    *(float*)((byte*)b + 4) = *(float*)((byte*)a + 4) * v ;
    *(float*)((byte*)b + 8) = *(float*)((byte*)a + 8) * v ;
    return b;
}

/// <summary>
/// Grows the box to include the point, checking each bound separately. Adding (2,-1,0.5) to
/// (0,0,0)-(1,1,1) gives (0,-1,0)-(2,1,1). A NaN coordinate changes nothing.
/// </summary>
internal static unsafe void cez(irr.core.ca *a, float x, float y, float z) {
    if (x > *(float*)((byte*)a + 12)) {
        *(float*)((byte*)a + 12) = x ;
    }
    if (y > *(float*)((byte*)a + 12 + 4)) {
        *(float*)((byte*)a + 12 + 4) = y ;
    }
    if (z > *(float*)((byte*)a + 12 + 8)) {
        *(float*)((byte*)a + 12 + 8) = z ;
    }
    if (x < *(float*)a) {
        *(float*)a = x ;
    }
    if (y < *(float*)((byte*)a + 4)) {
        *(float*)((byte*)a + 4) = y ;
    }
    if (z < *(float*)((byte*)a + 8)) {
        *(float*)((byte*)a + 8) = z ;
    }
}

/// <summary>
/// Convenience overload that unpacks a three-float vector.
/// </summary>
internal static unsafe void cez(irr.core.ca *a, irr.core.bz *p) {
    cez(a, *(float*)p, *(float*)((byte*)p + 4), *(float*)((byte*)p + 8)) ;
}

/// <summary>
/// Widens box a to enclose box b, the same way cab does for the stored box.
/// </summary>
internal static unsafe void cfa(irr.core.ca *a, irr.core.ca *b) {
    cez(a, *(float*)((byte*)b + 12), *(float*)((byte*)b + 12 + 4), *(float*)((byte*)b + 12 + 8)) ;
    cez(a, *(float*)b, *(float*)((byte*)b + 4), *(float*)((byte*)b + 8)) ;
}

/// <summary>
/// Copies the six box floats and returns a. cfe is identical.
/// </summary>
internal static unsafe irr.core.ca *cfb(irr.core.ca *a, irr.core.ca *b) {
    irr.core.ca *v1;

    v1 = (irr.core.ca *)a;
    *(float*)a = *(float*)b ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8) ;
    *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12) ;
    *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)b + 12 + 4) ;
    *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)b + 12 + 8) ;
    return v1;
}

internal static unsafe float *fqi(irr.core.cb *a, uint index) {
    return (float*)((byte*)a + index * 4);
}

/// <summary>
/// Writes the transpose of a into dest: dest element r*4+c receives a element c*4+r, so byte 4 of
/// dest takes byte 16 of a. a and dest must be different matrices, because entries already written
/// would otherwise be read back.
/// </summary>
internal static unsafe void cfc(irr.core.cb *a, irr.core.cb *dest) {
    *(float*)dest = *(float*)a ;
    *(float*)((byte*)dest + 4) = *(float*)((byte*)a + 16) ;
    *(float*)((byte*)dest + 8) = *(float*)((byte*)a + 32) ;
    *(float*)((byte*)dest + 12) = *(float*)((byte*)a + 48) ;
    *(float*)((byte*)dest + 16) = *(float*)((byte*)a + 4) ;
    *(float*)((byte*)dest + 20) = *(float*)((byte*)a + 20) ;
    *(float*)((byte*)dest + 24) = *(float*)((byte*)a + 36) ;
    *(float*)((byte*)dest + 28) = *(float*)((byte*)a + 52) ;
    *(float*)((byte*)dest + 32) = *(float*)((byte*)a + 8) ;
    *(float*)((byte*)dest + 36) = *(float*)((byte*)a + 24) ;
    *(float*)((byte*)dest + 40) = *(float*)((byte*)a + 40) ;
    *(float*)((byte*)dest + 44) = *(float*)((byte*)a + 56) ;
    *(float*)((byte*)dest + 48) = *(float*)((byte*)a + 12) ;
    *(float*)((byte*)dest + 52) = *(float*)((byte*)a + 28) ;
    *(float*)((byte*)dest + 56) = *(float*)((byte*)a + 44) ;
    *(float*)((byte*)dest + 60) = *(float*)((byte*)a + 60) ;
}

[System.Runtime.CompilerServices.SpecialName]
internal static unsafe irr.core.ca *cfe(irr.core.ca *a, irr.core.ca *b) {
    irr.core.ca *v1;

    v1 = (irr.core.ca *)a;
    *(float*)a = *(float*)b ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8) ;
    *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12) ;
    *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)b + 12 + 4) ;
    *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)b + 12 + 8) ;
    return v1;
}

/// <summary>
/// Copies three floats from other into a and returns a.
/// </summary>
[System.Runtime.CompilerServices.SpecialName]
internal static unsafe irr.core.bz *cff(irr.core.bz *a, irr.core.bz *other) {
    irr.core.bz *v1;

    v1 = (irr.core.bz *)a;
    *(float*)a = *(float*)other ;
    *(float*)((byte*)a + 4) = *(float*)((byte*)other + 4) ;
    *(float*)((byte*)a + 8) = *(float*)((byte*)other + 8) ;
    return v1;
}

internal static float fabsf(float _X) {
    return (float)System.Math.Abs(_X);
}
/// <summary>
/// True when the absolute value of a is at most tolerance, boundary included. -0.001 with a
/// tolerance of 0.001 gives true, and NaN gives false.
/// </summary>
[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
internal static bool cfh(float a, float tolerance) {
    int v2;

    if (fabsf(a) <= tolerance) {
        v2 = 1;
    } else {
        v2 = 0;
    }
    return v2 != 0;
}

/// <summary>
/// Computes the reciprocal in double and narrows it to float. An f of 0 gives infinity rather than
/// an exception.
/// </summary>
internal static float cfi(float f) {
    float v1;

    v1 = (float)(1.0 / f);
    return v1;
}

/// <summary>
/// Row-major indexing: float (row*4+col). Row 3, column 0 is byte 48, where ceu writes the
/// translation. fqk is identical, and row and col must be between 0 and 3 because they are not
/// checked.
/// </summary>
internal static unsafe float *cfj(irr.core.cb *a, int row, int col) {
    return (float*)((byte*)a + ((row << 2) + col) * 4);
}

internal static unsafe float *fqk(irr.core.cb *a, int row, int col) {
    return (float*)((byte*)a + ((row << 2) + col) * 4);
}
}
