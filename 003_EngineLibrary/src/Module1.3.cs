internal partial class Module1
{
    /// <summary>
    /// Zeroes the three floats at offset 152 and then copies them into the three floats at offset
    /// 140, so both vectors end as (0,0,0). The copy must come after the zeroing, or the block at
    /// 140 would take the old values.
    /// </summary>
    internal static unsafe void ResetGeneralPosition(irr.scene.GraphicObjectGeneral* obj)
    {
        *(float*)((nint)obj + 140 + 12) = 0f;
        *(float*)((nint)obj + 140 + 12 + 4) = 0f;
        *(float*)((nint)obj + 140 + 12 + 8) = 0f;
        *(float*)((nint)obj + 140) = *(float*)((nint)obj + 140 + 12);
        *(float*)((nint)obj + 140 + 4) = *(float*)((nint)obj + 140 + 12 + 4);
        *(float*)((nint)obj + 140 + 8) = *(float*)((nint)obj + 140 + 12 + 8);
    }

    /// <summary>
    /// Takes the line pointer and does nothing with it, so calling it has no effect on the object.
    /// </summary>
    internal static unsafe void LineNoOperation(irr.scene.GraphicObjectLine* line)
    {
    }

    /// <summary>
    /// Copies the x, y and z floats of endPt into the line's vector at offset 336. It calls dnu
    /// only after all three components are written, so dnu always sees the complete new point.
    /// </summary>
    internal static unsafe void SetLineEndPoint(irr.scene.GraphicObjectLine* line, irr.core.bz* endPt)
    {
        *(float*)((nint)line + 336) = *(float*)endPt;
        *(float*)((nint)line + 336 + 4) = *(float*)((nint)endPt + 4);
        *(float*)((nint)line + 336 + 8) = *(float*)((nint)endPt + 8);
        dnu(line);
    }

    /// <summary>
    /// Adds diffPos to the vector at offset 336 one component at a time, in double precision, and
    /// stores each sum back as float. For example, (1, 2, 3) plus (0.5, -2, 0) gives (1.5, 0, 3).
    /// dnu runs after all three sums are stored.
    /// </summary>
    internal static unsafe void MoveLineEndPoint(irr.scene.GraphicObjectLine* line, irr.core.bz* diffPos)
    {
        *(float*)((nint)line + 336) = (float)((double)(*(float*)((nint)line + 336)) + (double)(*(float*)diffPos));
        *(float*)((nint)line + 336 + 4) = (float)((double)(*(float*)((nint)diffPos + 4)) + (double)(*(float*)((nint)line + 336 + 4)));
        *(float*)((nint)line + 336 + 8) = (float)((double)(*(float*)((nint)diffPos + 8)) + (double)(*(float*)((nint)line + 336 + 8)));
        dnu(line);
    }

    /// <summary>
    /// Rotates the point in the XY plane about center and writes the result back into vector. The z
    /// float at offset 8 is never touched. The point is shifted so center sits at the origin,
    /// rotated, then shifted back. When auz*degrees equals π/2, (1,0) about (0,0) becomes (0,1), a
    /// counterclockwise turn.
    /// </summary>
    internal static unsafe void RotateXYByDegrees(irr.core.bz* vector, double degrees, irr.core.bz* center)
    {
        // The angle is multiplied by auz before use, because Math.Cos and Math.Sin below take
        // radians.
        degrees = auz * degrees;
        float relY;
        double sine;
        double cosine = System.Math.Cos(degrees);
        sine = System.Math.Sin(degrees);
        *(float*)vector = (float)((double)(*(float*)vector) - (double)(*(float*)center));
        // The x shift has already been written into vector on the line above, but the y shift is
        // kept in relY. This keeps the un-rotated relative y available for both formulas.
        relY = (float)((double)(*(float*)((nint)vector + 4)) - (double)(*(float*)((nint)center + 4)));
        // newY is computed before x is overwritten. The next line replaces the relative x that
        // this formula needs, so swapping the two lines would rotate y with an already rotated x.
        float newY = (float)(relY * cosine + *(float*)vector * sine);
        *(float*)vector = (float)(*(float*)vector * cosine - relY * sine);
        *(float*)((nint)vector + 4) = newY;
        *(float*)vector = (float)((double)(*(float*)center) + (double)(*(float*)vector));
        *(float*)((nint)vector + 4) = (float)((double)(*(float*)((nint)center + 4)) + (double)(*(float*)((nint)vector + 4)));
    }

    /// <summary>
    /// Reads the int at offset 372 and treats it as the mesh pointer, so the pointer field is held
    /// in 32 bits.
    /// </summary>
    internal static unsafe irr.scene.IMesh* GetMeshObjectMesh(irr.scene.GraphicObjectMesh* meshObject)
    {
        return (irr.scene.IMesh*)(*(int*)((nint)meshObject + 372));
    }

    internal static unsafe void MaterialArrayPushBack(irr.core.le* array, irr.video.SMaterial* element)
    {
        // Passes the array, the element and the int at the array's offset 8 as the third argument,
        // reinterpreted as unsigned.
        dpy(array, element, (uint)(*(int*)((nint)array + 8)));
    }

    internal static unsafe irr.video.SMaterial* MaterialArrayAt(irr.core.le* array, uint index)
    {
        // Element address is the base pointer stored at offset 0 plus index × 104 bytes; for
        // example, index 3 lands 312 bytes past the base. The index must be below the element
        // count, because nothing here checks it.
        return (irr.video.SMaterial*)((int)(index * 104u) + *(int*)array);
    }

    internal static unsafe void* AllocatorAllocate(irr.core.cw* allocator, uint cnt)
    {
        // The allocator argument is not used. cnt is passed to @new unchanged.
        return @new(cnt);
    }

    internal static unsafe void AllocatorDeallocate(irr.core.cw* allocator, void* ptr)
    {
        // The allocator argument is not used. The block goes straight to delete.
        delete(ptr);
    }

    internal static unsafe void FileBufLock(std.cy* buffer)
    {
        // The stream handle lives at offset 84, and zero means no file is attached.
        uint file = (uint)(*(int*)((nint)buffer + 84));
        if (file != 0u)
        {
            // Locks the stream only when a file is attached. FileBufUnlock must be called
            // afterwards with the same buffer to release it.
            _lock_file((_iobuf*)file);
        }
    }

    internal static unsafe void FileBufUnlock(std.cy* buffer)
    {
        // Reads the same offset-84 handle as FileBufLock, so the two calls pair on the same
        // stream.
        uint file = (uint)(*(int*)((nint)buffer + 84));
        if (file != 0u)
        {
            _unlock_file((_iobuf*)file);
        }
    }

    /// <summary>
    /// Puts a character back in front of the read position. It returns the character, or 0 when
    /// _Meta is -1, on success, and -1 when every route fails.
    /// </summary>
    internal static unsafe int FileBufPutBackFail(std.cy* buffer, int _Meta)
    {
        // The first route applies only when fnp is non-null and lies past fmv, meaning there is at
        // least one already-read byte inside the current buffer to step back over.
        if (fnp((std.cl*)buffer) != null && (nuint)(nint)fmv((std.cl*)buffer) < (nuint)(nint)fnp((std.cl*)buffer))
        {
            // Stepping back is allowed when _Meta is -1 (no particular character) or when it
            // equals the byte just before fnp. Otherwise the buffer content would not match what
            // is being put back.
            if ((byte)(-1 == _Meta ? 1 : 0) != 0 || (byte)((byte)(*(sbyte*)((nint)fnp((std.cl*)buffer) - 1)) == _Meta ? 1 : 0) != 0)
            {
                fne((std.cl*)buffer);
                int result;
                // A successful put-back of -1 returns 0 instead, so the caller does not read it as
                // the failure value -1.
                if (_Meta == -1)
                {
                    result = 0;
                }
                else
                {
                    result = _Meta;
                }

                return result;
            }
        }
        std.cy* putBackPos;
        uint file = (uint)(*(int*)((nint)buffer + 84));
        // The remaining routes need an attached file and a real character. _Meta equal to -1 skips
        // straight to the final return -1.
        if (file != 0u && (byte)(-1 == _Meta ? 1 : 0) == 0)
        {
            // ungetc is tried only when the int at offset 68 is zero. FileBufInitConverter stores
            // a non-zero value there when it keeps a converter.
            if (*(int*)((nint)buffer + 68) == 0)
            {
                _iobuf* stream = (_iobuf*)file;
                int pushed;
                // Only the low byte of _Meta is handed to ungetc. For example, 0x141 pushes back
                // 0x41, yet the method still returns 0x141.
                if (ungetc((byte)_Meta, stream) == -1)
                {
                    pushed = 0;
                }
                else
                {
                    pushed = 1;
                }
                if ((byte)pushed != 0)
                {
                    return _Meta;
                }
            }
            putBackPos = (std.cy*)((nint)buffer + 72);
            // Offset 72 is a one-byte put-back slot. If fnp already points at it, the slot is in
            // use, and a second character cannot be stored.
            if ((nint)fnp((std.cl*)buffer) != (nint)putBackPos)
            {
                *(sbyte*)putBackPos = (sbyte)_Meta;
                // FileBufSetBack saves the current buffer pointers and redirects reading to the
                // slot, so the stored byte is the next one read.
                FileBufSetBack(buffer);
                return _Meta;
            }
            // Reached when the slot is occupied.
            return -1;
        }
        // Reached when no file is attached or _Meta is -1.
        return -1;
    }

    internal static unsafe std.cl* FileBufSetBuffer(std.cy* buffer, sbyte* _Buffer, long _Count)
    {
        int bufferMode;
        // Without an attached file nothing is changed and null is returned.
        uint file = (uint)(*(int*)((nint)buffer + 84));
        if (file != 0u)
        {
            if (_Buffer == null && _Count == 0L)
            {
                // Null buffer with zero count selects mode 4, and any other pair selects mode 0.
                // In the Microsoft C runtime these are _IONBF and _IOFBF.
                bufferMode = 4;
            }
            else
            {
                bufferMode = 0;
            }
            // setvbuf returns zero on success. Only then is the buffer reinitialised with the same
            // file and the open flag, and only then is the buffer itself returned.
            if (setvbuf((_iobuf*)file, _Buffer, bufferMode, (uint)_Count) == 0)
            {
                FileBufInit(buffer, (_iobuf*)(*(int*)((nint)buffer + 84)), std.cy._Initfl._Openfl);
                return (std.cl*)buffer;
            }
        }
        return null;
    }

    internal static unsafe void FileBufInitConverter(std.cy* buffer, std.locale* _Loc)
    {
        // The converter is taken from the locale through dqp, and fnj decides whether it is kept.
        std.dj* converter = dqp(_Loc);
        // When fnj returns true, offset 68 is cleared, which later lets FileBufPutBackFail use
        // ungetc. Otherwise the converter pointer is stored there and fmz is called on the buffer.
        if (fnj((std.codecvt_base*)converter))
        {
            *(int*)((nint)buffer + 68) = 0;
        }
        else
        {
            *(int*)((nint)buffer + 68) = (int)converter;
            fmz((std.cl*)buffer);
        }
    }

    internal static unsafe std.di* StringBegin(std.ce* text, std.di* iterator)
    {
        sbyte* first;
        // The capacity at offset 20 decides where the characters live. At 16 or more they sit in a
        // separate block whose pointer is at offset 0. Below that, for example at the 15 set by
        // StringConstruct, they are stored inline at the start of the object itself.
        if (16u <= (uint)(*(int*)((nint)text + 20)))
        {
            first = (sbyte*)(*(int*)text);
        }
        else
        {
            first = (sbyte*)text;
        }
        *(int*)iterator = (int)first;
        return iterator;
    }

    internal static unsafe std.cy* FileBufClose(std.cy* buffer)
    {
        // The result stays equal to the buffer only if a file is attached, dqe succeeds and fclose
        // returns zero. Any failure turns it to null.
        std.cy* result = buffer;
        if (*(int*)((nint)buffer + 84) == 0)
        {
            result = null;
        }
        else
        {
            if (!dqe(buffer))
            {
                result = null;
            }
            // fclose runs even after dqe has failed, so the stream is closed either way.
            if (fclose((_iobuf*)(*(int*)((nint)buffer + 84))) != 0)
            {
                result = null;
            }
        }
        *(sbyte*)((nint)buffer + 80) = 0;
        *(sbyte*)((nint)buffer + 73) = 0;
        fmz((std.cl*)buffer);
        *(int*)((nint)buffer + 84) = 0;
        *(int*)((nint)buffer + 76) = axm;
        *(int*)((nint)buffer + 68) = 0;
        return result;
    }

    internal static unsafe void FileBufInit(std.cy* buffer, _iobuf* _File, std.cy._Initfl _Which)
    {
        _iobuf* countPtr;
        sbyte** nextPtr;
        // The flag at offset 80 is 1 only when _Which is _Openfl. FileBufClose later clears it.
        int opened = _Which == std.cy._Initfl._Openfl ? 1 : 0;
        *(sbyte*)((nint)buffer + 80) = (sbyte)opened;
        *(sbyte*)((nint)buffer + 73) = 0;
        fmz((std.cl*)buffer);
        if (_File != null)
        {
            nextPtr = (sbyte**)((nint)_File + 8);
            countPtr = (_iobuf*)((nint)_File + 4);
            // For an attached stream, passes the addresses of the stream's fields at offsets 8, 0
            // and 4, each twice, so fmz receives pointers into the stream itself.
            fmz((std.cl*)buffer, nextPtr, (sbyte**)_File, (int*)countPtr, nextPtr, (sbyte**)_File, (int*)countPtr);
        }
        *(int*)((nint)buffer + 84) = (int)_File;
        *(int*)((nint)buffer + 76) = axm;
        *(int*)((nint)buffer + 68) = 0;
    }

    internal static unsafe void FileBufResetBack(std.cy* buffer)
    {
        // Acts only while reading from the one-byte slot at offset 72. It restores the begin and
        // end pointers that FileBufSetBack saved at offsets 60 and 64.
        if ((nint)fmv((std.cl*)buffer) == (nint)buffer + 72)
        {
            int backEnd = *(int*)((nint)buffer + 64);
            // The saved end is passed as both current and end position, so reading resumes at the
            // end of the saved range.
            fmx((std.cl*)buffer, (sbyte*)(*(int*)((nint)buffer + 60)), (sbyte*)backEnd, (sbyte*)backEnd);
        }
    }

    internal static unsafe void FileBufSetBack(std.cy* buffer)
    {
        std.cy* backBuffer = (std.cy*)((nint)buffer + 72);
        // The current pointers are saved only when not already reading from the slot. A second
        // put-back therefore does not overwrite the saved position with slot addresses.
        if ((nint)fmv((std.cl*)buffer) != (nint)backBuffer)
        {
            *(int*)((nint)buffer + 60) = (int)fmv((std.cl*)buffer);
            *(int*)((nint)buffer + 64) = (int)fmw((std.cl*)buffer);
        }
        // Reading is pointed at the one-byte range from offset 72 to 73, so exactly the put-back
        // byte is read next.
        fmx((std.cl*)buffer, (sbyte*)backBuffer, (sbyte*)backBuffer, (sbyte*)((nint)buffer + 73));
    }

    internal static unsafe sbyte* StringIteratorPointer(std.di* iterator)
    {
        // The iterator holds one pointer-sized int, which is returned as the character pointer.
        return (sbyte*)(*(int*)iterator);
    }

    internal static unsafe sbyte* ConstStringIteratorPointer(std.bs* iterator)
    {
        return (sbyte*)(*(int*)iterator);
    }

    internal static unsafe std.di* StringIteratorInit(std.di* iterator, sbyte* _Parg, std._Container_base0* _Pstring)
    {
        *(int*)iterator = (int)_Parg;
        return iterator;
    }

    internal static unsafe std.bs* ConstStringIteratorInit(std.bs* iterator, sbyte* _Parg, std._Container_base0* _Pstring)
    {
        *(int*)iterator = (int)_Parg;
        return iterator;
    }

    internal static unsafe void FacetDestroy(std.locale.facet* facet)
    {
        // Forwards the facet to flj.
        flj(facet);
    }

    /// <summary>
    /// Puts the string into the empty inline state (capacity 15, size 0, terminating zero) before
    /// drc runs with _Count and _Ch.
    /// </summary>
    internal static unsafe std.ce* StringConstruct(std.ce* text, uint _Count, sbyte _Ch)
    {
        *(int*)((nint)text + 20) = 15;
        *(int*)((nint)text + 16) = 0;
        *(sbyte*)text = 0;
        drc(text, _Count, _Ch);
        return text;
    }

    internal static int EndOfFile()
    {
        // The same -1 value that FileBufPutBackFail treats as "no character" and returns on
        // failure.
        return -1;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool IntTypesEqual(int* _Left, int* _Right)
    {
        // True only when both pointed-to ints are equal.
        return (byte)(*_Left == *_Right ? 1 : 0) != 0;
    }

    internal static unsafe long GetTime64(long* _Time)
    {
        // Passes the pointer through to _time64 and returns its result unchanged.
        return _time64(_Time);
    }

    /// <summary>
    /// Leaves the string empty in the inline state: capacity 15 at offset 20, size 0 at offset 16
    /// and a zero first byte.
    /// </summary>
    internal static unsafe std.ce* StringConstruct(std.ce* text)
    {
        *(int*)((nint)text + 20) = 15;
        *(int*)((nint)text + 16) = 0;
        *(sbyte*)text = 0;
        return text;
    }

    internal static unsafe void StringTidy(std.ce* text)
    {
        // Uses the same capacity test as StringBegin, so only a separately allocated block is
        // freed. After the reset the capacity is 15, so a second call frees nothing.
        if (16u <= (uint)(*(int*)((nint)text + 20)))
        {
            delete((void*)(*(int*)text));
        }
        *(int*)((nint)text + 20) = 15;
        *(int*)((nint)text + 16) = 0;
        *(sbyte*)text = 0;
    }

    internal static unsafe std.gw* StringValueConstruct(std.gw* value, std.gs* _Al)
    {
        // _Al is not used. The value pointer comes back unchanged.
        return value;
    }

    internal static unsafe std.gs* AllocatorIdentity(std.gs* allocator)
    {
        return allocator;
    }

    internal static unsafe void StringValueDestroy(std.gw* value)
    {
    }

    internal static unsafe uint StringSize(std.ce* text)
    {
        // The character count is the int at offset 16. StringConstruct and StringTidy set it to 0.
        return (uint)(*(int*)((nint)text + 16));
    }

    internal static unsafe sbyte* CharMove(sbyte* _First1, sbyte* _First2, uint _Count)
    {
        // memmove is used so that overlapping source and destination ranges are copied correctly.
        return (sbyte*)memmove((void*)_First1, (void*)_First2, _Count);
    }

    internal static unsafe uint AllocatorMaxSize(std.gs* allocator)
    {
        return uint.MaxValue;
    }

    internal static unsafe uint StringMaxSize(std.ce* text)
    {
        // One below uint.MaxValue (4294967295).
        return 4294967294u;
    }

    internal static unsafe void CharAllocatorDeallocate(std.gs* allocator, sbyte* _Ptr, uint count)
    {
        // count is not used. The block goes straight to delete.
        delete((void*)_Ptr);
    }

    internal static unsafe void CharAssign(sbyte* _Left, sbyte* _Right)
    {
        *_Left = *_Right;
    }

    /// <summary>
    /// Zeroes five ints from offset 216 to 232. These include the mesh pointer (220), the width
    /// (224), the height (228) and the flag (232) read by the accessors below.
    /// </summary>
    internal static unsafe void ResetPolygonFields(irr.scene.GraphicObjectPolygon* polygon)
    {
        *(int*)((nint)polygon + 220) = 0;
        *(int*)((nint)polygon + 228) = 0;
        *(int*)((nint)polygon + 224) = 0;
        *(int*)((nint)polygon + 232) = 0;
        *(int*)((nint)polygon + 216) = 0;
    }

    internal static unsafe irr.scene.IMesh* GetPolygonMesh(irr.scene.GraphicObjectPolygon* polygon)
    {
        return (irr.scene.IMesh*)(*(int*)((nint)polygon + 220));
    }

    /// <summary>
    /// Both sizes are truncated to whole unsigned numbers before storing; 12.7 becomes 12. dsi is
    /// called only after both are written.
    /// </summary>
    internal static unsafe void SetPolygonSize(irr.scene.GraphicObjectPolygon* polygon, float newWidth, float newHeight)
    {
        *(uint*)((nint)polygon + 224) = (uint)(double)newWidth;
        *(uint*)((nint)polygon + 228) = (uint)(double)newHeight;
        dsi(polygon);
    }

    /// <summary>
    /// Reads the stored unsigned width and height back as floats, so a width set as 12.7 reads back
    /// as 12.
    /// </summary>
    internal static unsafe void GetPolygonSize(irr.scene.GraphicObjectPolygon* polygon, float* width, float* height)
    {
        *width = (float)(double)(uint)(*(int*)((nint)polygon + 224));
        *height = (float)(double)(uint)(*(int*)((nint)polygon + 228));
    }

    /// <summary>
    /// Same conversion as the overload above, written into the two floats of size, which is
    /// returned for chaining.
    /// </summary>
    internal static unsafe irr.core.ga* GetPolygonSize(irr.scene.GraphicObjectPolygon* polygon, irr.core.ga* size)
    {
        *(float*)size = (float)(double)(uint)(*(int*)((nint)polygon + 224));
        *(float*)((nint)size + 4) = (float)(double)(uint)(*(int*)((nint)polygon + 228));
        return size;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool HasPolygonFlag(irr.scene.GraphicObjectPolygon* polygon)
    {
        bool result = false;
        // Any non-zero value at offset 232 counts as set.
        if (*(int*)((nint)polygon + 232) != 0)
        {
            result = true;
        }
        return result;
    }

    internal static unsafe SVertexData* VertexDataArrayAt(irr.core.lf* array, uint index)
    {
        // Each element is 32 bytes (eight floats, matching VertexDataAssign), so index 2 is 64
        // bytes past the base pointer at offset 0. The index is not checked against the size.
        return (SVertexData*)((int)(index * 32u) + *(int*)array);
    }

    internal static unsafe uint VertexDataArraySize(irr.core.lf* array)
    {
        // The element count is the int at offset 8.
        return (uint)(*(int*)((nint)array + 8));
    }

    internal static unsafe void* VertexDataAllocate(irr.core.lg* allocator, uint cnt)
    {
        return @new(cnt);
    }

    internal static unsafe void VertexDataDeallocate(irr.core.lg* allocator, void* ptr)
    {
        delete(ptr);
    }

    /// <summary>
    /// Copies element into the slot at ptr when ptr is non-null. If the copy throws, the finally
    /// block calls the two-argument delete with target and ptr.
    /// </summary>
    internal static unsafe void VertexDataConstruct(irr.core.lg* allocator, SVertexData* ptr, SVertexData* element)
    {
        SVertexData* target = ptr;
        bool constructed = false;
        try
        {
            if (ptr != null)
            {
                VertexDataAssign(ptr, element);
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)target, (void*)ptr);
            }
        }
    }

    internal static unsafe void VertexDataDestruct(irr.core.lg* allocator, SVertexData* ptr)
    {
    }

    /// <summary>
    /// Copies eight floats in three groups, at offsets 0–8, 12–20 and 24–28, covering all 32 bytes.
    /// target is returned so assignments can be chained.
    /// </summary>
    [System.Runtime.CompilerServices.SpecialName]
    internal static unsafe SVertexData* VertexDataAssign(SVertexData* target, SVertexData* source)
    {
        *(float*)target = *(float*)source;
        *(float*)((nint)target + 4) = *(float*)((nint)source + 4);
        *(float*)((nint)target + 8) = *(float*)((nint)source + 8);
        *(float*)((nint)target + 12) = *(float*)((nint)source + 12);
        *(float*)((nint)target + 12 + 4) = *(float*)((nint)source + 12 + 4);
        *(float*)((nint)target + 12 + 8) = *(float*)((nint)source + 12 + 8);
        *(float*)((nint)target + 24) = *(float*)((nint)source + 24);
        *(float*)((nint)target + 24 + 4) = *(float*)((nint)source + 24 + 4);
        return target;
    }

    internal static unsafe void* VertexDataDelete(SVertexData* vertex, uint flags)
    {
        // Bit 0 of flags decides whether the memory is released. The pointer is returned in both
        // cases.
        if ((flags & 1u) != 0u)
        {
            delete((void*)vertex);
        }
        return (void*)vertex;
    }

    internal static unsafe void VertexDataDestroy(SVertexData* vertex)
    {
    }

    internal static unsafe void SetGridVisible(irr.scene.CGridSceneNode* grid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool isVisible)
    {
        *(bool*)((nint)grid + 180) = isVisible;
    }

    internal static unsafe float GetGridExtent(irr.scene.CGridSceneNode* grid)
    {
        uint offset;
        // hasOffset is 1 when the offset at 200 is non-zero and 0 otherwise. It is added to the
        // divisor and subtracted from 16383.
        ushort hasOffset = (ushort)(*(int*)((nint)grid + 200) != 0 ? 1 : 0);
        offset = (uint)(*(int*)((nint)grid + 200));
        // Example: spacing 10 at offset 184 and offset 4 give 10 × 4 / 5 = 8, and 8 × 16382 =
        // 131056.
        return (float)((float)((double)(*(float*)((nint)grid + 184)) * (double)(float)(double)offset / (float)(double)(hasOffset + offset)) * (16383d - (uint)hasOffset));
    }

    internal static unsafe irr.core.ca* GetGridBoundingBox(irr.scene.CGridSceneNode* grid)
    {
        // Returns the address of the box stored inside the grid, so changes through it alter the
        // grid.
        return (irr.core.ca*)((nint)grid + 440);
    }

    internal static unsafe uint GetGridMaterialCount(irr.scene.CGridSceneNode* grid)
    {
        // Always one material, matching GetGridMaterial.
        return 1u;
    }

    internal static unsafe irr.video.SMaterial* GetGridMaterial(irr.scene.CGridSceneNode* grid, uint i)
    {
        // i is not used. Every index yields the same material at offset 288.
        return (irr.video.SMaterial*)((nint)grid + 288);
    }

    internal static unsafe float GetGridSpacing(irr.scene.CGridSceneNode* grid)
    {
        return *(float*)((nint)grid + 184);
    }

    internal static unsafe float GetGridSize(irr.scene.CGridSceneNode* grid)
    {
        return *(float*)((nint)grid + 188);
    }

    internal static unsafe uint GetGridOffset(irr.scene.CGridSceneNode* grid)
    {
        return (uint)(*(int*)((nint)grid + 200));
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool IsGridActive(irr.scene.CGridSceneNode* grid)
    {
        return *(byte*)((nint)grid + 204) != 0;
    }

    internal static unsafe void SetGridOffset(irr.scene.CGridSceneNode* grid, uint newoffset)
    {
        *(int*)((nint)grid + 200) = (int)newoffset;
        // dty runs after the new offset is stored, so it sees the updated value.
        dty(grid);
    }

    internal static unsafe void SetGridActive(irr.scene.CGridSceneNode* grid, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool active)
    {
        *(bool*)((nint)grid + 204) = active;
    }

    internal static unsafe irr.IrrlichtDevice* GetReceiverDevice(EngineLibrary.CMyIrrlichtEventReceiver* receiver)
    {
        // The device pointer is kept as an int at offset 68 of the receiver.
        return (irr.IrrlichtDevice*)(*(int*)((nint)receiver + 68));
    }

    /// <summary>
    /// Moves the helper to (x, y), rebuilds its screen vertex array from the source vertices and
    /// drops any that fall past the right or bottom edge. It then resets a set of four-int
    /// rectangles and shrinks some of them when the helper sits near those edges.
    /// </summary>
    internal static unsafe void SetHelperPosition(EngineLibrary.CHelperObject* helper, int x, int y)
    {
        int bottomSpace;
        irr.video.S3DVertex* current, clearPos;
        int rightSpace, screenWidth;
        irr.video.S3DVertex* vertices;
        int screenHeight, radius, posX;
        irr.video.S3DVertex* end;
        int remaining;
        irr.video.S3DVertex* allocated;
        int borderWidth, posY;
        irr.video.S3DVertex* source;
        uint vertexCount;
        // The viewport rectangle pointer is at offset 96. Width is the int at 8 minus the int at
        // 0, and height is the int at 12 minus the int at 4.
        uint viewport = (uint)(*(int*)((nint)helper + 96));
        int nearRightOffset, centerRightSpace, radiusBottomSpace, centerBottomSpace, centerOffset;
        float screenY, screenX;
        uint builtCount, oldVertices;
        if (viewport != 0u)
        {
            irr.core.ch* rect = (irr.core.ch*)viewport;
            screenHeight = *(int*)((nint)rect + 12) - *(int*)((nint)rect + 4);
            screenWidth = *(int*)((nint)rect + 8) - *(int*)rect;
        }
        else
        {
            // Without a viewport both limits are 65535, so clipping below practically never
            // triggers.
            screenHeight = 65535;
            screenWidth = 65535;
        }
        *(int*)helper = x;
        *(int*)((nint)helper + 4) = y;
        // The previous vertex array at offset 52 is freed through fmf and cleared before a new one
        // is allocated.
        oldVertices = (uint)(*(int*)((nint)helper + 52));
        if (oldVertices != 0u)
        {
            fmf((void*)oldVertices);
            *(int*)((nint)helper + 52) = 0;
        }
        vertexCount = (uint)(*(int*)((nint)helper + 36));
        uint byteSize;
        // Each vertex is 36 bytes. 119304647 × 36 = 4294967292 still fits in uint, but one more
        // vertex would overflow, so larger counts request uint.MaxValue bytes instead.
        if (vertexCount <= 119304647u)
        {
            byteSize = vertexCount * 36u;
        }
        else
        {
            byteSize = uint.MaxValue;
        }
        allocated = (irr.video.S3DVertex*)fme(byteSize);
        bool initialized = false;
        try
        {
            if (allocated != null)
            {
                remaining = (int)vertexCount - 1;
                if (remaining >= 0)
                {
                    // clearPos starts 20 bytes into each vertex. The writes cover offsets 0–20, 28
                    // and 32, and leave offset 24 (the color in Irrlicht's S3DVertex) unset.
                    clearPos = (irr.video.S3DVertex*)((nint)allocated + 20);
                    do
                    {
                        *(float*)((nint)clearPos - 20) = 0f;
                        *(float*)((nint)clearPos - 16) = 0f;
                        *(float*)((nint)clearPos - 12) = 0f;
                        *(float*)((nint)clearPos - 8) = 0f;
                        *(float*)((nint)clearPos - 4) = 0f;
                        *(float*)clearPos = 0f;
                        *(float*)((nint)clearPos + 8) = 0f;
                        *(float*)((nint)clearPos + 12) = 0f;
                        clearPos = (irr.video.S3DVertex*)((nint)clearPos + 36);
                        remaining = remaining - 1;
                    } while (remaining >= 0);
                }
                vertices = allocated;
            }
            else
            {
                vertices = null;
            }
            initialized = true;
        }
        finally
        {
            // If anything in the try block throws, the new allocation is released through fmf
            // before the exception leaves.
            if (!initialized)
            {
                fmf((void*)allocated);
            }
        }
        *(int*)((nint)helper + 52) = (int)vertices;
        // Source vertices come from offset 48 and are read in step with the destination.
        source = (irr.video.S3DVertex*)(*(int*)((nint)helper + 48));
        builtCount = (uint)(*(int*)((nint)helper + 36));
        end = (irr.video.S3DVertex*)((int)(builtCount * 36u) + (nint)vertices);
        *(int*)((nint)helper + 40) = (int)builtCount;
        current = vertices;
        if ((nuint)(nint)vertices < (nuint)(nint)end)
        {
            float maxX, offsetY;
            float offsetX = x;
            offsetY = y;
            maxX = screenWidth;
            do
            {
                // chi is called on each destination and source pair before the helper position is
                // added to x and y and z is set to 0.
                chi(current, source);
                screenX = (float)((double)(*(float*)current) + (double)offsetX);
                *(float*)current = screenX;
                screenY = (float)((double)offsetY + (double)(*(float*)((nint)current + 4)));
                *(float*)((nint)current + 4) = screenY;
                *(float*)((nint)current + 8) = 0f;
                // A vertex past the right or bottom edge is dropped. end moves back one slot and
                // current steps back, so the next source vertex overwrites the same slot. With 3
                // sources where only the second is off screen, slots 0 and 1 end up holding
                // sources 0 and 2, and the count becomes 2.
                if ((double)screenX > (double)maxX || (double)screenY > (double)(float)screenHeight)
                {
                    *(int*)((nint)helper + 40) = *(int*)((nint)helper + 40) + -1;
                    end = (irr.video.S3DVertex*)((nint)end - 36);
                    current = (irr.video.S3DVertex*)((nint)current - 36);
                }
                current = (irr.video.S3DVertex*)((nint)current + 36);
                source = (irr.video.S3DVertex*)((nint)source + 36);
            } while ((nuint)(nint)current < (nuint)(nint)end);
        }
        *(int*)((nint)helper + 212) = 0;
        *(int*)((nint)helper + 212 + 4) = 0;
        *(int*)((nint)helper + 212 + 8) = 100;
        *(int*)((nint)helper + 212 + 8 + 4) = 100;
        *(int*)((nint)helper + 228) = 0;
        *(int*)((nint)helper + 228 + 4) = 0;
        *(int*)((nint)helper + 228 + 8) = 20;
        *(int*)((nint)helper + 228 + 8 + 4) = 20;
        *(int*)((nint)helper + 260) = 0;
        *(int*)((nint)helper + 260 + 4) = 0;
        *(int*)((nint)helper + 260 + 8) = 20;
        *(int*)((nint)helper + 260 + 8 + 4) = 20;
        *(int*)((nint)helper + 276) = 0;
        *(int*)((nint)helper + 276 + 4) = 0;
        *(int*)((nint)helper + 276 + 8) = 20;
        *(int*)((nint)helper + 276 + 8 + 4) = 20;
        *(int*)((nint)helper + 292) = 0;
        *(int*)((nint)helper + 292 + 4) = 0;
        *(int*)((nint)helper + 292 + 8) = 20;
        *(int*)((nint)helper + 292 + 8 + 4) = 20;
        *(int*)((nint)helper + 308) = 0;
        *(int*)((nint)helper + 308 + 4) = 0;
        *(int*)((nint)helper + 308 + 8) = 50;
        *(int*)((nint)helper + 308 + 8 + 4) = 50;
        *(int*)((nint)helper + 244) = 0;
        *(int*)((nint)helper + 244 + 4) = 0;
        *(int*)((nint)helper + 244 + 8) = 50;
        *(int*)((nint)helper + 244 + 8 + 4) = 50;
        *(int*)((nint)helper + 324) = 0;
        *(int*)((nint)helper + 324 + 4) = 0;
        *(int*)((nint)helper + 324 + 8) = 40;
        *(int*)((nint)helper + 324 + 8 + 4) = 40;
        // The rectangles were just reset to full size. Each check below shrinks one edge (the int
        // at +8 or +12 of a rectangle) by how close the helper is to the screen border.
        posY = *(int*)((nint)helper + 4);
        bottomSpace = screenHeight - posY;
        // Example: height 600 and y = 570 give bottomSpace 30, so the 100-high rectangle at 212
        // gets its bottom edge set to 80.
        if (bottomSpace < 50)
        {
            *(int*)((nint)helper + 224) = bottomSpace + 50;
        }
        posX = *(int*)helper;
        rightSpace = screenWidth - posX;
        if (rightSpace < 50)
        {
            *(int*)((nint)helper + 220) = rightSpace + 50;
        }
        if (bottomSpace < 10)
        {
            *(int*)((nint)helper + 240) = bottomSpace + 10;
            *(int*)((nint)helper + 272) = bottomSpace + 10;
        }
        borderWidth = *(int*)((nint)helper + 8);
        radius = *(int*)((nint)helper + 12);
        // borderWidth is at offset 8 and radius at offset 12. With radius 40 and border 10,
        // centerOffset is 5 − 40 = −35.
        centerOffset = borderWidth / 2 - radius;
        centerBottomSpace = screenHeight + (centerOffset - posY);
        if (centerBottomSpace < 20)
        {
            *(int*)((nint)helper + 288) = centerBottomSpace + 10;
        }
        radiusBottomSpace = screenHeight + (radius - posY);
        if (radiusBottomSpace < 20)
        {
            *(int*)((nint)helper + 304) = radiusBottomSpace;
        }
        if (bottomSpace < 25)
        {
            *(int*)((nint)helper + 256) = bottomSpace + 25;
        }
        // bottomSpace is negative only when the helper lies below the visible area.
        if (bottomSpace < 0)
        {
            *(int*)((nint)helper + 320) = bottomSpace + 75;
        }
        if (bottomSpace < 20)
        {
            *(int*)((nint)helper + 336) = bottomSpace + 20;
        }
        centerRightSpace = screenWidth + (centerOffset - posX);
        if (centerRightSpace < 20)
        {
            *(int*)((nint)helper + 236) = centerRightSpace + 10;
        }
        if (rightSpace < 25)
        {
            *(int*)((nint)helper + 252) = rightSpace + 25;
        }
        if (rightSpace < 20)
        {
            *(int*)((nint)helper + 332) = rightSpace + 20;
        }
        // The condition holds when the space to the right, screenWidth − posX, is less than
        // borderWidth − radius.
        if (screenWidth < borderWidth - radius + posX)
        {
            *(int*)((nint)helper + 268) = screenWidth + (radius - borderWidth - posX) + 20;
        }
        if (rightSpace < 10)
        {
            nearRightOffset = rightSpace + 10;
            *(int*)((nint)helper + 284) = nearRightOffset;
            *(int*)((nint)helper + 300) = nearRightOffset;
        }
    }

    internal static unsafe void RebuildHelperCircle(EngineLibrary.CHelperObject* helper, int R)
    {
        // The old circle array at 60 is freed and its vertex count at 32 zeroed before dvi builds
        // a new one.
        uint circle = (uint)(*(int*)((nint)helper + 60));
        if (circle != 0u)
        {
            fmf((void*)circle);
            *(int*)((nint)helper + 32) = 0;
        }
        *(int*)((nint)helper + 60) = (int)dvi(helper, R, *(irr.video.SColor*)((nint)helper + 24), (int*)((nint)helper + 32));
    }

    internal static unsafe void SetHelperRadius(EngineLibrary.CHelperObject* helper, int R, int borderWidth)
    {
        *(int*)((nint)helper + 12) = R;
        *(int*)((nint)helper + 8) = borderWidth;
        // Geometry is rebuilt at the current x and y only when the int at offset 20 is non-zero.
        // Otherwise the new radius and border take effect on the next SetHelperPosition.
        if (*(int*)((nint)helper + 20) != 0)
        {
            SetHelperPosition(helper, *(int*)helper, *(int*)((nint)helper + 4));
        }
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool HelperHitTest(EngineLibrary.CHelperObject* helper, int hitX, int hitY)
    {
        // A disabled helper (byte 84 zero) never reports a hit. Points past the viewport width or
        // height (65535 without a viewport) are also rejected.
        if (*(byte*)((nint)helper + 84) != 0)
        {
            int radius, dy, dx, distance, negRadius, absDx;
            irr.core.ch* viewport = (irr.core.ch*)(*(int*)((nint)helper + 96));
            if (hitY <= (viewport == null ? 65535 : *(int*)((nint)viewport + 12) - *(int*)((nint)viewport + 4)))
            {
                if (hitX <= (viewport == null ? 65535 : *(int*)((nint)viewport + 8) - *(int*)viewport))
                {
                    dx = hitX - *(int*)helper;
                    dy = hitY - *(int*)((nint)helper + 4);
                    absDx = System.Math.Abs(dx);
                    // The centre cross is two overlapping boxes, 41 by 19 and 19 by 41 pixels.
                    if (absDx < 21 && System.Math.Abs(dy) < 10 || System.Math.Abs(dy) < 21 && absDx < 10)
                    {
                        return true;
                    }
                    radius = *(int*)((nint)helper + 12);
                    negRadius = -radius;
                    // (uint)(dy + 9) <= 18 holds exactly for dy from −9 to 9, because negative
                    // sums wrap to huge unsigned values. This band covers dx between −radius and
                    // borderWidth − radius.
                    if (dx > negRadius && dx < *(int*)((nint)helper + 8) - radius && (uint)(dy + 9) <= 18u)
                    {
                        return true;
                    }
                    if (dx < radius && dx > radius - *(int*)((nint)helper + 8) && (uint)(dy + 9) <= 18u)
                    {
                        return true;
                    }
                    if ((uint)(dx + 9) <= 18u && dy < radius && dy > radius - *(int*)((nint)helper + 8))
                    {
                        return true;
                    }
                    // The upward vertical band is tested only while byte 90 is zero.
                    if (*(byte*)((nint)helper + 90) == 0 && (uint)(dx + 9) <= 18u && dy < *(int*)((nint)helper + 8) - radius && dy > negRadius)
                    {
                        return true;
                    }
                    // The distance is truncated to an int and must lie strictly between radius −
                    // borderWidth and radius. Example: radius 40, border 10, dx = dy = 24 gives
                    // √1152 ≈ 33.9 → 33, which is a hit.
                    distance = (int)System.Math.Sqrt((double)(dy * dy + dx * dx));
                    if (distance < radius && distance > radius - *(int*)((nint)helper + 8))
                    {
                        return true;
                    }
                    return false;
                }
            }
        }
        return false;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool HelperHandleHitTest(EngineLibrary.CHelperObject* helper, int hitX, int hitY)
    {
        // Same regions as HelperHitTest but with a smaller centre cross and no ring test. Each
        // region counts only when no handle is active (offset 156 is −1) and that region's byte is
        // set.
        if (*(byte*)((nint)helper + 84) != 0)
        {
            int dy, radius, dx, activeHandle, negRadius, absDx;
            irr.core.ch* viewport = (irr.core.ch*)(*(int*)((nint)helper + 96));
            if (hitY <= *(int*)((nint)viewport + 12) - *(int*)((nint)viewport + 4))
            {
                if (hitX <= *(int*)((nint)viewport + 8) - *(int*)viewport)
                {
                    dx = hitX - *(int*)helper;
                    dy = hitY - *(int*)((nint)helper + 4);
                    absDx = System.Math.Abs(dx);
                    // The centre cross uses the byte at offset 89, the same one as the upward
                    // vertical band below.
                    if (absDx < 17 && System.Math.Abs(dy) < 8 || System.Math.Abs(dy) < 17 && absDx < 8)
                    {
                        if (*(int*)((nint)helper + 156) == -1 && *(byte*)((nint)helper + 89) != 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    radius = *(int*)((nint)helper + 12);
                    negRadius = -radius;
                    if (dx > negRadius && dx < *(int*)((nint)helper + 8) - radius && (uint)(dy + 9) <= 18u)
                    {
                        if (*(int*)((nint)helper + 156) == -1 && *(byte*)((nint)helper + 87) != 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    if (dx < radius && dx > radius - *(int*)((nint)helper + 8) && (uint)(dy + 9) <= 18u)
                    {
                        if (*(int*)((nint)helper + 156) == -1 && *(byte*)((nint)helper + 86) != 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    // This band also accepts active handle 6. When it fails, control falls through
                    // to the next test instead of returning false.
                    if ((uint)(dx + 9) <= 18u && dy < radius && dy > radius - *(int*)((nint)helper + 8))
                    {
                        activeHandle = *(int*)((nint)helper + 156);
                        if (activeHandle == 6 || activeHandle == -1)
                        {
                            if (*(byte*)((nint)helper + 88) != 0)
                            {
                                return true;
                            }
                        }
                    }
                    if (*(byte*)((nint)helper + 90) == 0 && (uint)(dx + 9) <= 18u && dy > negRadius && dy < *(int*)((nint)helper + 8) - radius)
                    {
                        if (*(int*)((nint)helper + 156) == -1 && *(byte*)((nint)helper + 89) != 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    return false;
                }
            }
        }
        return false;
    }

    internal static unsafe irr.video.S3DVertex* CreateHelperRing(EngineLibrary.CHelperObject* helper, int R, int borderWidth, irr.video.SColor color, int* nOfVertexes)
    {
        // Forwards to dvj with R − borderWidth and R as its two radii. For example, R 40 and
        // border 10 pass 30 and 40.
        return dvj(helper, R - borderWidth, R, color, nOfVertexes);
    }

    internal static unsafe float Vector2Length(irr.core.ga* vector)
    {
        double x;
        double y = *(float*)((nint)vector + 4);
        x = *(float*)vector;
        // The sum of squares is rounded to float before the square root. (3, 4) gives 5.
        return (float)System.Math.Sqrt((double)(float)(x * x + y * y));
    }

    internal static unsafe float Vector2Dot(irr.core.ga* vector, irr.core.ga* other)
    {
        // Standard 2D dot product, x·x′ + y·y′, computed in double and returned as float.
        return (float)((double)(*(float*)((nint)other + 4)) * (double)(*(float*)((nint)vector + 4)) + (double)(*(float*)other) * (double)(*(float*)vector));
    }

    internal static float acosf(float _X)
    {
        // Computes in double and narrows the result to float.
        return (float)System.Math.Acos((double)_X);
    }

    internal static float acos(float _X)
    {
        return (float)System.Math.Acos((double)_X);
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool IsLineAnimatorActive(EngineLibrary.CLineAnimator* animator)
    {
        // The active flag is the byte at offset 53.
        return *(byte*)((nint)animator + 53) != 0;
    }

    internal static unsafe void SetLineAnimatorActive(EngineLibrary.CLineAnimator* animator, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool isActive)
    {
        *(bool*)((nint)animator + 53) = isActive;
    }

    internal static unsafe irr.scene.ISceneNodeAnimator* CloneLineAnimator(EngineLibrary.CLineAnimator* animator, irr.scene.ISceneNode* node, irr.scene.ISceneManager* newManager)
    {
        // Returns the same animator instead of a copy; node and newManager are not used.
        return (irr.scene.ISceneNodeAnimator*)animator;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool AnimatorOnEvent(irr.scene.ISceneNodeAnimator* animator, irr.SEvent* @event)
    {
        // Never consumes events.
        return false;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool AnimatorIsEventReceiverEnabled(irr.scene.ISceneNodeAnimator* animator)
    {
        return false;
    }

    internal static unsafe irr.scene.ESCENE_NODE_ANIMATOR_TYPE AnimatorGetType(irr.scene.ISceneNodeAnimator* animator)
    {
        return irr.scene.ESCENE_NODE_ANIMATOR_TYPE.ESNAT_UNKNOWN;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool AnimatorHasFinished(irr.scene.ISceneNodeAnimator* animator)
    {
        return false;
    }

    internal static float atan2f(float _Y, float _X)
    {
        // y comes first, as in Math.Atan2, and the result is narrowed to float.
        return (float)System.Math.Atan2((double)_Y, (double)_X);
    }

    internal static float atan2(float _Y, float _X)
    {
        return (float)System.Math.Atan2((double)_Y, (double)_X);
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static unsafe bool VectorsNotEqual(irr.core.bz* vector, irr.core.bz* other)
    {
        // True exactly when clc, given a tolerance of 1e-06, returns false.
        return (byte)(!clc(vector, other, 1e-06f) ? 1 : 0) != 0;
    }

    internal static unsafe void* DeleteSkpOptionsManager(irr.scene.SkpOptionsManager* manager, uint flags)
    {
        // eih always runs on the manager. The memory is released only when bit 0 of flags is set,
        // the same convention as VertexDataDelete.
        eih(manager);
        if ((flags & 1u) != 0u)
        {
            delete((void*)manager);
        }
        return (void*)manager;
    }
}
