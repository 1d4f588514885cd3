/*
 * Static helpers that read, write, initialise and release unmanaged structures by fixed byte
 * offsets through raw pointers. They also convert managed colour and vector arrays into unmanaged
 * buffers, and include a few small vector and matrix calculations. The offsets assume 4-byte
 * pointers: dfh finds one pointer at offset 0 and another at offset 4, and several methods compare
 * or advance pointers as 32-bit ints. None of these methods keep state of their own; everything
 * they touch is memory the caller passes in. Buffers that are replaced are first passed to fmf,
 * and teardown methods (dfh, dgc, dge and the others) clean up owned members before an optional
 * delete of the object itself.
 */
using System;
using System.Runtime.InteropServices;

internal partial class Module1 {

    internal unsafe static int dej(irr.scene.CTriangleSelectorUSN* a) {
        // Returns the int stored 20 bytes into the selector.
        return *(int*)((byte*)a + 20);
    }

    /// <summary>
    /// Zeroes nine consecutive floats (36 bytes), three groups of three, and returns the same
    /// pointer so it can be chained.
    /// </summary>
    internal unsafe static irr.core.cd* cat(irr.core.cd* a) {
        *(float*)a = 0F;
        *(float*)((byte*)a + 4) = 0F;
        *(float*)((byte*)a + 8) = 0F;
        *(float*)((byte*)a + 12) = 0F;
        *(float*)((byte*)a + 12 + 4) = 0F;
        *(float*)((byte*)a + 12 + 8) = 0F;
        *(float*)((byte*)a + 24) = 0F;
        *(float*)((byte*)a + 24 + 4) = 0F;
        *(float*)((byte*)a + 24 + 8) = 0F;
        return a;
    }

    /// <summary>
    /// Each output float is in.x, in.y and in.z times three floats of a, spaced 16 bytes apart,
    /// plus a float from offsets 48..56. For example, with 1 at offsets 0, 20 and 40, zeros
    /// elsewhere in those columns, and (10,20,30) at 48..56, an input of (1,2,3) gives (11,22,33).
    /// Every input component is read in every line, so out and in should not share memory, or later
    /// lines would see values that were already overwritten.
    /// </summary>
    internal unsafe static void cfg(irr.core.cb* a, irr.core.bz* @out, irr.core.bz* @in) {
        *(float*)@out = ((float)((double)(*(float*)((byte*)a + 16)) * (double)(*(float*)((byte*)@in + 4)) + ((double)(*(float*)@in) * (double)(*(float*)a)) + ((double)(*(float*)((byte*)a + 32)) * (double)(*(float*)((byte*)@in + 8))) + ((double)(*(float*)((byte*)a + 48)))));
        *(float*)((byte*)@out + 4) = ((float)((double)(*(float*)((byte*)a + 4)) * (double)(*(float*)@in) + ((double)(*(float*)((byte*)a + 20)) * (double)(*(float*)((byte*)@in + 4))) + ((double)(*(float*)((byte*)a + 36)) * (double)(*(float*)((byte*)@in + 8))) + ((double)(*(float*)((byte*)a + 52)))));
        *(float*)((byte*)@out + 8) = ((float)((double)(*(float*)((byte*)a + 8)) * (double)(*(float*)@in) + ((double)(*(float*)((byte*)a + 24)) * (double)(*(float*)((byte*)@in + 4))) + ((double)(*(float*)((byte*)a + 40)) * (double)(*(float*)((byte*)@in + 8))) + ((double)(*(float*)((byte*)a + 56)))));
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dex(EngineLibrary.ElementsIndexMap* a, int nodeId, int elemId_raw, int elemId_inner) {
        return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dfb(irr.scene.RelationLine* a) {
        // Any nonzero byte at offset 12 counts as true.
        return *((byte*)a + 12) != 0;
    }

    /// <summary>
    /// Copies the three floats at offsets 324..332 into b and returns b.
    /// </summary>
    internal unsafe static irr.core.bz* dfc(irr.scene.GraphicObjectLine* a, irr.core.bz* b) {
        *(float*)b = *(float*)((byte*)a + 324);
        *(float*)((byte*)b + 4) = *(float*)((byte*)a + 324 + 4);
        *(float*)((byte*)b + 8) = *(float*)((byte*)a + 324 + 8);
        return b;
    }

    internal unsafe static void dfe(EngineLibrary.CUnmanagedCommand* a) {
        // The params block is embedded at offset 4 of the command, so only that block is passed to
        // cbc; the command itself is not deleted here.
        cbc((EngineLibrary.Params*)((byte*)a + 4));
    }

    internal unsafe static CommandResultType dff(EngineLibrary.CUCommandResult* a) {
        // The first int of the result is reinterpreted as a CommandResultType value, and nothing
        // checks that it is in range.
        return (CommandResultType)(*(int*)a);
    }

    internal unsafe static int dfg(EngineLibrary.CUCommandResultInt* a) {
        // The int payload sits just after the 4-byte result type read by dff.
        return *(int*)((byte*)a + 4);
    }

    /// <summary>
    /// Tears down a batch that holds two pointer arrays: commands at offset 0 with their count at
    /// 16, and params at offset 4 with their count at 20. Each non-null entry has cbc run on its
    /// params before it is deleted, then the array itself goes to fmf. The batch struct itself
    /// stays allocated; dgv adds that step.
    /// </summary>
    internal unsafe static void dfh(EngineLibrary.CUnmanagedBatch* a) {


        var paramsCursor = (EngineLibrary.Params**)null;
        var commandCursor = (EngineLibrary.CUnmanagedCommand**)null;
        var parameters = (EngineLibrary.Params*)null;
        var command = (EngineLibrary.CUnmanagedCommand*)null;
        var commands = *(EngineLibrary.CUnmanagedCommand***)a;

        if ((commands != null)) {

            // The count at offset 16 bounds the walk, so it must match the number of slots in the
            // array.
            var commandsEnd = commands + *(int*)((byte*)a + 16);
            commandCursor = commands;

            if ((commandCursor < commandsEnd)) {
                do {
                    command = *commandCursor;

                    if ((command != null)) {
                        // Each command owns an embedded params block at offset 4, and it is
                        // cleaned before the command memory is deleted.
                        cbc((EngineLibrary.Params*)((byte*)command + 4));
                        delete(command);
                    }

                    commandCursor += 1;
                } while ((commandCursor < commandsEnd));
            }

            fmf(commands);
        }

        // The pointer at offset 4 is tested as a 32-bit int, so a null params array skips this
        // whole block.
        if ((*(int*)((byte*)a + 4) != 0)) {
            var paramsList = *(EngineLibrary.Params***)((byte*)a + 4);
            var paramsEnd = paramsList + *(int*)((byte*)a + 20);
            paramsCursor = paramsList;

            if ((paramsCursor < paramsEnd)) {
                do {
                    parameters = *paramsCursor;

                    if ((parameters != null)) {
                        cbc(parameters);
                        delete(parameters);
                    }

                    paramsCursor += 1;
                } while ((paramsCursor < paramsEnd));
            }

            fmf(paramsList);
        }
    }

    /// <summary>
    /// Cleans the command's embedded params, then deletes the command only when bit 0 of b is set.
    /// With b=0 the memory survives, for callers that own storage elsewhere. The pointer is
    /// returned in either case, even when it has been deleted.
    /// </summary>
    internal unsafe static void* dfi(EngineLibrary.CUnmanagedCommand* a, uint b) {

        cbc((EngineLibrary.Params*)((byte*)a + 4));

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    /// <summary>
    /// Same flag rule as dfi: cbc always runs, and the memory is deleted only if b is odd.
    /// </summary>
    internal unsafe static void* dfj(EngineLibrary.Params* a, uint b) {

        cbc(a);

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    /// <summary>
    /// Resets the first int to 0 and the next two to -1; dhv applies the same pattern.
    /// </summary>
    internal unsafe static EngineLibrary.SSelectedGraphicObject* dfk(EngineLibrary.SSelectedGraphicObject* a) {
        *(int*)a = 0;
        *(int*)((byte*)a + 4) = (-1);
        *(int*)((byte*)a + 8) = (-1);
        return a;
    }

    /// <summary>
    /// Stores the new position, then takes ownership of clip. The pointer previously held at offset
    /// 36 is deleted before clip replaces it, so callers must not keep using the old clip.
    /// </summary>
    internal unsafe static void dfm(EngineLibrary.C2DCoordsWidget* a, int sX, int sY, irr.core.ch* clip) {

        *(int*)((byte*)a + 28) = sX;
        *(int*)((byte*)a + 32) = sY;

        var oldClip = *(irr.core.ch**)((byte*)a + 36);

        if ((oldClip != null)) {
            delete(oldClip);
        }

        *(irr.core.ch**)((byte*)a + 36) = clip;
    }

    /// <summary>
    /// The visibility flag is the first byte of the widget.
    /// </summary>
    internal unsafe static void dfn(EngineLibrary.C2DCoordsWidget* a, [MarshalAs(UnmanagedType.U1)] bool visible) {
        *(bool*)a = visible;
    }

    internal unsafe static void dfo(EngineLibrary.CCameraWidget* a, int X, int Y) {
        *(int*)a = X;
        *(int*)((byte*)a + 4) = Y;
    }

    /// <summary>
    /// Zeroes the two ints of the struct and returns it.
    /// </summary>
    internal unsafe static EngineLibrary.SNodeItemsChanged* dfp(EngineLibrary.SNodeItemsChanged* a) {
        *(int*)a = 0;
        *(int*)((byte*)a + 4) = 0;
        return a;
    }

    internal unsafe static EngineLibrary.IrrlichtMode dfq(EngineLibrary.CMyIrrlichtEventReceiver* a) {
        // Reads the mode from offset 76 as a raw int cast to IrrlichtMode.
        return (EngineLibrary.IrrlichtMode)(*(int*)((byte*)a + 76));
    }

    internal unsafe static int dfr(EngineLibrary.CMyIrrlichtEventReceiver* a) {
        return *(int*)((byte*)a + 80);
    }

    /// <summary>
    /// Copies the two ints at offsets 12 and 16 into b.
    /// </summary>
    internal unsafe static irr.core.cj* dft(EngineLibrary.CMyIrrlichtEventReceiver* a, irr.core.cj* b) {
        *(int*)b = *(int*)((byte*)a + 12);
        *(int*)((byte*)b + 4) = *(int*)((byte*)a + 12 + 4);
        return b;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dfu(EngineLibrary.CMyIrrlichtEventReceiver* a) {
        // Any nonzero byte at offset 36 reads as true.
        return *((byte*)a + 36) != 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dfz(EngineLibrary.CLineAnimator* a) {
        return *((byte*)a + 52) != 0;
    }

    /// <summary>
    /// Returns in b the last 12-byte entry of the array whose pointer is stored at offset 12 and
    /// whose count is at offset 24. If the pointer slot reads as zero, b is set to (0,0,0).
    /// </summary>
    internal unsafe static irr.core.bz* dga(EngineLibrary.CLineAnimator* a, irr.core.bz* b) {


        switch ((uint)*(int*)((byte*)a + 12)) {
        case 0U:
            *(float*)b = 0F;
            *(float*)((byte*)b + 4) = 0F;
            *(float*)((byte*)b + 8) = 0F;
            return b;
        }

        // The last entry starts at base + count*12 - 12; with a count of 3 that is base + 24.
        var lastPoint = *(byte**)((byte*)a + 12) + *(int*)((byte*)a + 24) * 12 - 12;
        *(float*)b = *(float*)lastPoint;
        *(float*)((byte*)b + 4) = *(float*)(lastPoint + 4);
        *(float*)((byte*)b + 8) = *(float*)(lastPoint + 8);
        return b;
    }

    /// <summary>
    /// Passes the data buffer at offset 0 to fmf when it is set, then deletes the stack itself only
    /// if bit 0 of b is set.
    /// </summary>
    internal unsafe static void* dgc(EngineLibrary.CStack* a, uint b) {

        var data = *(void**)a;
        if ((data != null)) {
            fmf(data);
        }

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    /// <summary>
    /// Does the same buffer release as dgc but never deletes the stack object.
    /// </summary>
    internal unsafe static void dgd(EngineLibrary.CStack* a) {

        var data = *(void**)a;

        if ((data != null)) {
            fmf(data);
        }
    }

    internal unsafe static void* dge(EngineLibrary.CHelperObject* a, uint b) {

        // dfl runs first so the object's members are cleaned before any delete; bit 0 of b decides
        // whether the object memory goes too.
        dfl(a);

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    internal unsafe static void* dgf(EngineLibrary.CCameraWidget* a, uint b) {

        // The same two-step teardown as dge, with cwb cleaning the camera widget.
        cwb(a);

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    internal unsafe static void* dgg(EngineLibrary.C2DCoordsWidget* a, uint b) {

        // The same two-step teardown, with cbh cleaning the coordinates widget.
        cbh(a);

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    internal unsafe static void* dgh(std.dc* a, uint b) {

        // The pointer is reinterpreted as std.dd so that dhb can run on it; dgk does the same
        // without the optional delete.
        dhb((std.dd*)a);

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    /// <summary>
    /// Passes the buffer at offset 0 to fmf, then applies the bit-0 delete rule; dgj is identical
    /// for kc.
    /// </summary>
    internal unsafe static void* dgi(EngineLibrary.kb* a, uint b) {

        var data = *(void**)a;

        if ((data != null)) {
            fmf(data);
        }

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    internal unsafe static void* dgj(EngineLibrary.kc* a, uint b) {

        var data = *(void**)a;

        if ((data != null)) {
            fmf(data);
        }

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    internal unsafe static void dgk(std.dc* a) {
        dhb((std.dd*)a);
    }

    /// <summary>
    /// Copies a managed vector into three floats, swapping Y and Z. Managed (X,Y,Z) = (1,2,3) is
    /// stored as 1,3,2. Nothing is written if either side is null, and doubles are narrowed to
    /// float.
    /// </summary>
    internal unsafe static void dgl(ELDENIA.Arena3D.Design.Vector mv, irr.core.bz* nv) {

        if (((nv != null) && ((object)mv != null))) {
            *(float*)nv = (float)(mv.X);
            *(float*)((byte*)nv + 4) = (float)(mv.Z);
            *(float*)((byte*)nv + 8) = (float)(mv.Y);
        }
    }

    /// <summary>
    /// Reverses the axis swap of dgl: the float at offset 4 becomes Z and the float at offset 8
    /// becomes Y.
    /// </summary>
    internal unsafe static void dgq(irr.core.bz* nv, ELDENIA.Arena3D.Design.Vector mv) {

        if ((nv != null)) {

            if (((object)mv == null)) {
                mv = new ELDENIA.Arena3D.Design.Vector();
            }

            mv.X = (double)(*(float*)nv);
            mv.Y = (double)(*(float*)((byte*)nv + 8));
            mv.Z = (double)(*(float*)((byte*)nv + 4));
        }
    }

    /// <summary>
    /// Replaces *unmanaged with a new buffer of 4 bytes per colour, and fills it through dgr. A
    /// null array leaves the old buffer untouched; a non-null one always gives up the old buffer to
    /// fmf first.
    /// </summary>
    internal unsafe static void dgt(System.Drawing.Color[] @managed, irr.video.SColor** @unmanaged) {


        if ((@managed != null)) {

            var oldColors = *@unmanaged;

            if ((oldColors != null)) {
                fmf(oldColors);
            }

            var count = (uint)((@managed.Length));
            uint byteCount;

            // 1073741823 is the largest count whose times-four still fits in a uint. Larger counts
            // request uint.MaxValue instead of a size that has wrapped around. For example, 5
            // colours need 20 bytes.
            if ((count <= 1073741823U)) {
                byteCount = count << 2;
            } else {
                byteCount = uint.MaxValue;
            }

            *@unmanaged = (irr.video.SColor*)fme(byteCount);
            var i = 0;

            if ((0 < @managed.Length)) {
                do {
                    dgr(@managed[i], (irr.video.SColor*)((byte*)*@unmanaged + i * 4));
                    i += 1;

                } while ((i < @managed.Length));
            }
        }
    }

    /// <summary>
    /// Builds a new buffer of 12 bytes per vector and zero-fills it. Each non-null managed vector
    /// is then written with Y and Z swapped, as in dgl. Null entries stay (0,0,0). A null array
    /// leaves *unmanaged as it was.
    /// </summary>
    internal unsafe static void dgu(ELDENIA.Arena3D.Design.Vector[] @managed, irr.core.bz** @unmanaged) {


        if ((@managed != null)) {

            var oldVectors = *@unmanaged;

            if ((oldVectors != null)) {
                fmf(oldVectors);
            }

            var count = (uint)((@managed.Length));
            uint byteCount;

            // 357913941 is the largest count whose times-12 still fits in a uint; anything larger
            // requests uint.MaxValue so the size cannot wrap.
            if ((count <= 357913941U)) {
                byteCount = count * 12U;
            } else {
                byteCount = uint.MaxValue;
            }

            var vectors = (irr.core.bz*)fme(byteCount);

            if ((vectors != null)) {
                var component = (float*)vectors;

                // Zeroes every slot first so entries for null managed vectors end up as (0,0,0)
                // rather than leftover memory.
                for (var remaining = (int)count - 1; remaining >= 0; remaining--) {
                    component[0] = 0F;
                    component[1] = 0F;
                    component[2] = 0F;
                    component += 3;
                }
            }

            *@unmanaged = vectors;

            var i = 0;

            if ((0 < @managed.Length)) {

                var offset = 0U;

                do {

                    // offset advances by 12 bytes per element, so element i lands at byte i*12;
                    // the third vector starts at byte 24.
                    var target = (irr.core.bz*)((byte*)*@unmanaged + offset);
                    var vector = @managed[i];

                    if (((target != null) && ((object)vector != null))) {
                        *(float*)target = (float)(vector.X);
                        *(float*)((byte*)target + 4) = (float)(vector.Z);
                        *(float*)((byte*)target + 8) = (float)(vector.Y);
                    }

                    i += 1;
                    offset += 12U;

                } while ((i < @managed.Length));
            }
        }
    }

    /// <summary>
    /// Runs dfh to release both arrays the batch owns, then deletes the batch itself if bit 0 of b
    /// is set.
    /// </summary>
    internal unsafe static void* dgv(EngineLibrary.CUnmanagedBatch* a, uint b) {

        dfh(a);

        if ((b & 1U) != 0U) {
            delete(a);
        }

        return a;
    }

    /// <summary>
    /// Starts with a capacity of 10 at offset 4 and a 40-byte buffer (10 entries of 4 bytes). The
    /// int at offset 8 is set to -1, the value that dhg, dhm and dhp test for on their own types.
    /// </summary>
    internal unsafe static EngineLibrary.da* dgw(EngineLibrary.da* a) {
        *(int*)((byte*)a + 4) = 10;
        *(void**)a = fme(10U << 2);
        *(int*)((byte*)a + 8) = (-1);
        return a;
    }

    /// <summary>
    /// Passes the buffer from dgw to fmf but leaves the struct's other fields unchanged.
    /// </summary>
    internal unsafe static void dgy(EngineLibrary.da* a) {
        var data = *(void**)a;

        if ((data != null)) {
            fmf(data);
        }
    }

    /// <summary>
    /// Copies the first int of a into b; dha copies the int at offset 4 instead.
    /// </summary>
    internal unsafe static std.kd* dgz(std.db* a, std.kd* b) {
        *(int*)b = *(int*)a;
        return b;
    }

    internal unsafe static std.kd* dha(std.db* a, std.kd* b) {
        *(int*)b = *(int*)((byte*)a + 4);
        return b;
    }

    internal unsafe static std.de* dhd(std.dd* a, std.de* b) {
        *(int*)b = *(int*)((byte*)a + 4);
        return b;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhe(std.dd* a) {
        // True exactly when the count that dhw returns is zero.
        return *(int*)((byte*)a + 8) == 0;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhg(EngineLibrary.ci* a) {
        return *(int*)((byte*)a + 8) == (-1);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhj(std.bt* a, std.bt* _Right) {
        // Compares only the first 4 bytes of each argument, the stored position, for equality; dhk
        // is its negation.
        return *(int*)a == *(int*)_Right;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhk(std.bt* a, std.bt* _Right) {
        return *(int*)a != *(int*)_Right;
    }

    internal unsafe static std.dg* dhl(std.df* a) {
        // Follows the node pointer stored at a and returns the address 12 bytes into that node,
        // the same place dim and dib point to.
        return (std.dg*)(*(byte**)a + 12);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhm(EngineLibrary.kb* a) {
        // True when the int at offset 8 still holds the -1 sentinel.
        return *(int*)((byte*)a + 8) == (-1);
    }

    internal unsafe static void dho(EngineLibrary.kb* a) {
        var data = *(void**)a;

        if ((data != null)) {
            fmf(data);
        }
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhp(EngineLibrary.kc* a) {
        return *(int*)((byte*)a + 8) == (-1);
    }

    internal unsafe static void dhr(EngineLibrary.kc* a) {
        var data = *(void**)a;

        if ((data != null)) {
            fmf(data);
        }
    }

    /// <summary>
    /// Returns the stored position as an int pointer.
    /// </summary>
    internal unsafe static int* dhs(std.kd* a) {
        return *(int**)a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dhu(std.kg* a, std.kg* _Right) {
        return *(int*)a != *(int*)_Right;
    }

    internal unsafe static EngineLibrary.SChangedGraphicObject* dhv(EngineLibrary.SChangedGraphicObject* a) {

        *(int*)a = 0;
        *(int*)((byte*)a + 4) = (-1);
        *(int*)((byte*)a + 8) = (-1);

        return a;
    }

    internal unsafe static uint dhw(std.dd* a) {
        return *(uint*)((byte*)a + 8);
    }

    /// <summary>
    /// Stores in b whatever node dik finds for the key, and returns b.
    /// </summary>
    internal unsafe static std.de* dhx(std.dd* a, std.de* b, int* _Keyval) {
        *(std.dp._Node**)b = dik(a, _Keyval);
        return b;
    }

    internal unsafe static std.dp._Node** dhy(std.dd* a) {
        // Returns the head node pointer kept at offset 4 of the container; diu and djd read slots
        // inside that head.
        return *(std.dp._Node***)((byte*)a + 4);
    }

    internal unsafe static void dia(std.dq* a) {
        // Deletes the pointer stored at offset 4 of a.
        delete(*(void**)((byte*)a + 4));
    }

    internal unsafe static int* dib(std.dp._Node* _Pnode) {
        return (int*)((byte*)_Pnode + 12);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dic(std.bu* a, int* _Left, int* _Right) {
        // Ordinary less-than on the two pointed-to ints; the a argument is not read.
        return *_Left < *_Right;
    }

    internal unsafe static std.bt* dhi(std.bt* a) {
        // Runs dip on the same memory viewed as std.df, then returns the original pointer.
        dip((&*(std.df*)a));
        return a;
    }

    internal unsafe static std.dg* did(std.df* a) {
        return (std.dg*)(*(byte**)a + 12);
    }

    internal unsafe static std.dp._Node* die(std.df* a) {
        return *(std.dp._Node**)a;
    }

    internal unsafe static std.de* dif(std.de* a, std.dp._Node* _Pnode, std.dq* _Plist) {
        *(std.dp._Node**)a = _Pnode;
        return a;
    }

    internal unsafe static std.kd* dig(std.kd* a, int* _Parg, std._Container_base0* _Pvector) {
        *(int**)a = _Parg;
        return a;
    }

    internal unsafe static std.kd* dht(std.kd* a) {
        (*(int*)a) += 4;
        return a;
    }

    internal unsafe static int* dih(std.kg* a) {
        return *(int**)a;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dii(std.kg* a, std.kg* _Right) {
        return *(int*)a == *(int*)_Right;
    }

    /// <summary>
    /// The node's first 4 bytes hold the link that djb follows after recursing.
    /// </summary>
    internal unsafe static std.dp._Node** dil(std.dp._Node* _Pnode) {
        return (std.dp._Node**)_Pnode;
    }

    internal unsafe static std.dg* dim(std.dp._Node* _Pnode) {
        return (std.dg*)((byte*)_Pnode + 12);
    }

    internal unsafe static void din(std.du* a, std.dp._Node* _Ptr, uint __unnamed001) {
        // Deletes the node; the count argument is ignored.
        delete(_Ptr);
    }

    internal unsafe static std.bt* dio(std.bt* a, std.dp._Node* _Pnode, std.dq* _Plist) {
        *(std.dp._Node**)a = _Pnode;
        return a;
    }

    internal unsafe static std.kg* diq(std.kg* a, int* _Parg, std._Container_base0* _Pvector) {
        *(int**)a = _Parg;
        return a;
    }

    internal unsafe static std.kg* dir(std.kg* a) {
        (*(int*)a) += 4;
        return a;
    }

    internal unsafe static void dis(std.kg* a, std.kg* b) {
    }

    internal unsafe static std.dp._Node** diu(std.dd* a) {
        // Returns the address of the link slot 4 bytes into the head node; djd returns the slot at
        // 8.
        return (std.dp._Node**)(*(byte**)((byte*)a + 4) + 4);
    }

    internal unsafe static sbyte* div(std.dp._Node* _Pnode) {
        // div and diw expose the single flag bytes at offsets 20 and 21 of a node; djb stops at
        // any node whose byte 21 is nonzero.
        return (sbyte*)((byte*)_Pnode + 20);
    }

    internal unsafe static sbyte* diw(std.dp._Node* _Pnode) {
        return (sbyte*)((byte*)_Pnode + 21);
    }

    internal unsafe static std.dp._Node** dix(std.dp._Node* _Pnode) {
        return (std.dp._Node**)((byte*)_Pnode + 4);
    }

    internal unsafe static std.dp._Node** diy(std.dp._Node* _Pnode) {
        return (std.dp._Node**)((byte*)_Pnode + 8);
    }

    internal unsafe static std.df* dja(std.df* a, std.dp._Node* _Pnode, std.dq* _Plist) {
        *(std.dp._Node**)a = _Pnode;
        return a;
    }

    /// <summary>
    /// Deletes a subtree of nodes. It recurses on the link at offset 8 and loops on the link at
    /// offset 0, so only that one side adds call depth. The walk ends on reaching a node whose byte
    /// at offset 21 is nonzero, and that node is never deleted.
    /// </summary>
    internal unsafe static void djb(std.dd* a, std.dp._Node* _Rootnode) {
        while ((*diw(_Rootnode) == 0)) {
            
            djb(a, *diy(_Rootnode));

            // The link is read before delete, because the node memory is gone afterwards.
            var leftNode = *dil(_Rootnode);
            delete(_Rootnode);
            _Rootnode = leftNode;
        }
    }

    internal unsafe static std.dp._Node** djd(std.dd* a) {
        return (std.dp._Node**)(*(byte**)((byte*)a + 4) + 8);
    }

    /// <summary>
    /// Fills 16 floats, using the same offsets cfg reads, so depth z goes through the float at 40
    /// and the float at 56. For zNear=1 and zFar=101, offset 40 is 0.01 and offset 56 is -0.01, so
    /// z=1 maps to 0 and z=101 maps to 1. Equal near and far planes, or a zero width or height,
    /// divide by zero in double arithmetic and give infinities.
    /// </summary>
    internal unsafe static irr.core.cb* djg(irr.core.cb* a, float widthOfViewVolume, float heightOfViewVolume, float zNear, float zFar) {
        
        *(float*)a = ((float)(2.0 / (double)widthOfViewVolume));
        *(float*)((byte*)a + 4) = 0F;
        *(float*)((byte*)a + 8) = 0F;
        *(float*)((byte*)a + 12) = 0F;
        *(float*)((byte*)a + 16) = 0F;
        *(float*)((byte*)a + 20) = ((float)(2.0 / (double)heightOfViewVolume));
        *(float*)((byte*)a + 24) = 0F;
        *(float*)((byte*)a + 28) = 0F;
        *(float*)((byte*)a + 32) = 0F;
        *(float*)((byte*)a + 36) = 0F;
        *(float*)((byte*)a + 40) = ((float)(1.0 / ((double)zFar - (double)zNear)));
        *(float*)((byte*)a + 44) = 0F;
        *(float*)((byte*)a + 48) = 0F;
        *(float*)((byte*)a + 52) = 0F;
        var nearPlane = (double)zNear;
        *(float*)((byte*)a + 56) = ((float)(nearPlane / (nearPlane - (double)zFar)));
        *(float*)((byte*)a + 60) = 1F;
        return a;
    }

    internal unsafe static void djh(sbyte* _Left, sbyte* _Right) {

        // Swaps the two bytes through a temporary; passing the same pointer twice leaves the byte
        // unchanged.
        var temp = _Left[0];

        (*_Left) = _Right[0];
        (*_Right) = temp;
    }

    internal unsafe static int* dji(std.dg* _Val) {
        return (int*)_Val;
    }

    internal unsafe static std.dg* djj(std.dg* _Val) {
        return _Val;
    }

    internal unsafe static void djk(std.dl* _Alval, std.dg* _Pdest) {
    }

    internal unsafe static void djl(std.dl* a, std.dg* _Ptr) {
    }

    internal unsafe static sbyte* djm(sbyte* _Arg) {
        return _Arg;
    }

    internal unsafe static void djn(std.dg* _Ptr) {
    }

    internal unsafe static void dju(std._Iterator_base0* a, void* b) {
    }

    internal unsafe static uint djv(irr.video.SColor* a) {
        // The low 8 bits of the packed colour; djw, djx and djy read bytes 1, 2 and 3, which on a
        // little-endian layout are bits 8-15, 16-23 and 24-31.
        return (uint)((*(int*)a) & 255);
    }

    internal unsafe static uint djw(irr.video.SColor* a) {
        return (uint)(*((byte*)a + 1));
    }

    internal unsafe static uint djx(irr.video.SColor* a) {
        return (uint)(*((byte*)a + 2));
    }

    internal unsafe static uint djy(irr.video.SColor* a) {
        return (uint)(*((byte*)a + 3));
    }

    internal unsafe static void djz(irr.video.SColor* a, uint b) {
        *(sbyte*)a = unchecked((sbyte)b);
    }

    internal unsafe static void dka(irr.video.SColor* a, uint g) {
        (*(int*)a) = (*(int*)a) ^ ((((int)g << 8) ^ (*(int*)a)) & 65280);
    }

    internal unsafe static void dkb(irr.video.SColor* a, uint r) {
        (*(int*)a) = (*(int*)a) ^ ((((int)r << 16) ^ (*(int*)a)) & 16711680);
    }

    internal static double abs(double _X) {
        // Math.Abs returns NaN for NaN input and never throws for doubles.
        return System.Math.Abs(_X);
    }
    internal static uint dke() {
        return (uint)3;
    }

    internal unsafe static int dkf(irr.core.ch* a) {
        // The int at offset 8 minus the int at offset 0; 10 and 110 give 100. The result goes
        // negative if the second is smaller.
        return *(int*)((byte*)a + 8) - *(int*)a;
    }

    internal unsafe static irr.scene.Relations* dkg(irr.scene.Relations* a) {

        *(int*)a = 0;
        *(int*)((byte*)a + 4) = 0;
        *(int*)((byte*)a + 8) = 0;

        return a;
    }

    internal unsafe static void dki(irr.scene.GraphicObjectGeneral* a) {
        *(int*)((byte*)a + 208) = 0;
    }

    /// <summary>
    /// Stores the array pointer and its count side by side; the file system does not copy the
    /// objects.
    /// </summary>
    internal unsafe static void dkj(ELDENIA.Arena.UI.Visualization.StreamConversions.CStreamFileSystem* a, ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject** strObjs, int count) {
        *(ELDENIA.Arena.UI.Visualization.StreamConversions.UStreamObject***)((byte*)a + 12) = strObjs;
        *(int*)((byte*)a + 16) = count;
    }

    internal unsafe static irr.scene.IMesh* dkq(irr.scene.GraphicObjectBillboardLabel* a) {
        return *(irr.scene.IMesh**)((byte*)a + 412);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dkw(irr.scene.GraphicObjectBillboardLabel* a) {
        return *((byte*)a + 240) != 0;
    }

    internal unsafe static irr.core.ga* dky(irr.core.ga* a, float nx, float ny) {
        *(float*)a = nx;
        *(float*)((byte*)a + 4) = ny;
        return a;
    }

    internal unsafe static char* dlb(irr.core.hd* a, uint index) {
        // Element index of a 2-byte array; nothing checks index against a length. dmc uses the
        // same stride for ushorts.
        return (char*)(*(byte**)a + index * 2U);
    }

    internal unsafe static irr.gui.SGUISpriteFrame* dlc(irr.core.kr* a, uint index) {
        // Entries are 8 bytes apart, so index 3 starts at byte 24; dlh, dlm and dln use strides of
        // 20, 28 and 16.
        return (irr.gui.SGUISpriteFrame*)(*(byte**)a + (index << 3));
    }

    internal unsafe static void dlf(irr.core.ks* a, irr.scene.GraphicObjectBillboardLabel.SSymbolInfo* element) {
        // Inserts at the position given by the count at offset 8, which dli also returns, so the
        // element goes after the last used entry.
        dlq(a, element, (uint)(*(int*)((byte*)a + 8)));
    }

    internal unsafe static irr.scene.GraphicObjectBillboardLabel.SSymbolInfo* dlh(irr.core.ks* a, uint index) {
        return (irr.scene.GraphicObjectBillboardLabel.SSymbolInfo*)(*(byte**)a + index * 20U);
    }

    internal unsafe static uint dli(irr.core.ks* a) {
        return (uint)(*(int*)((byte*)a + 8));
    }

    internal unsafe static void* dlk(irr.core.cz* a, uint cnt) {
        // a is not read; cnt is passed straight to @new.
        return @new(cnt);
    }

    internal unsafe static void dll(irr.core.cz* a, void* ptr) {
        delete(ptr);
    }

    internal unsafe static irr.gui.SGUISprite* dlm(irr.core.kt* a, uint index) {
        return (irr.gui.SGUISprite*)(*(byte**)a + index * 28U);
    }

    internal unsafe static irr.core.ch* dln(irr.core.kv* a, uint index) {
        return (irr.core.ch*)(*(byte**)a + index * 16U);
    }

    internal unsafe static void dls(irr.core.cz* a, irr.scene.GraphicObjectBillboardLabel.SSymbolInfo* ptr) {
    }

    internal unsafe static irr.core.hm* chu(irr.core.hm* a, irr.core.ga* other) {
        *(float*)a = *(float*)other;
        *(float*)((byte*)a + 4) = *(float*)((byte*)other + 4);
        return a;
    }

    internal unsafe static ushort* dmc(irr.core.fy* a, uint index) {
        return (ushort*)(*(byte**)a + index * 2U);
    }

    internal unsafe static void dmd(irr.core.gb* a, uint usedNow) {

        // Grows through cqp only when the capacity at offset 4 is below usedNow. The used count is
        // then set even when it shrinks, and the storage is kept. dme follows the same rule with
        // cqh.
        if (((uint)(*(int*)((byte*)a + 4)) < usedNow)) {
            cqp(a, usedNow);
        }

        *(int*)((byte*)a + 8) = (int)usedNow;
    }

    internal unsafe static void dme(irr.core.fy* a, uint usedNow) {

        if (((uint)(*(int*)((byte*)a + 4)) < usedNow)) {
            cqh(a, usedNow);
        }

        *(int*)((byte*)a + 8) = (int)usedNow;
    }

    internal unsafe static irr.core.bz* dmf(irr.core.bz* a, float v) {
        *(float*)a = ((float)((double)(*(float*)a) * (double)v));
        *(float*)((byte*)a + 4) = ((float)((double)(*(float*)((byte*)a + 4)) * (double)v));
        *(float*)((byte*)a + 8) = ((float)((double)v * (double)(*(float*)((byte*)a + 8))));
        return a;
    }

    /// <summary>
    /// Clears the five ints at offsets 216-232. These cover the mesh pointer dmn returns, the width
    /// and height that dmq reads, and the flag dms tests.
    /// </summary>
    internal unsafe static void dmk(irr.scene.GraphicObjectBitmap* a) {

        *(int*)((byte*)a + 220) = 0;

        *(int*)((byte*)a + 228) = 0;
        *(int*)((byte*)a + 224) = 0;
        *(int*)((byte*)a + 232) = 0;
        *(int*)((byte*)a + 216) = 0;
    }

    internal unsafe static irr.scene.IMesh* dmn(irr.scene.GraphicObjectBitmap* a) {
        return *(irr.scene.IMesh**)((byte*)a + 220);
    }

    internal unsafe static void dmp(irr.scene.GraphicObjectBitmap* a, float newWidth, float newHeight) {

        *(uint*)((byte*)a + 224) = (uint)newWidth;
        *(uint*)((byte*)a + 228) = (uint)newHeight;

        dml(a);
    }

    internal unsafe static void dmq(irr.scene.GraphicObjectBitmap* a, float* width, float* height) {

        *(float*)width = (float)(uint)(*(int*)((byte*)a + 224));
        *(float*)height = (float)(uint)(*(int*)((byte*)a + 228));
    }

    internal unsafe static irr.core.ga* dmq(irr.scene.GraphicObjectBitmap* a, irr.core.ga* b) {

        *(float*)b = (float)(uint)(*(int*)((byte*)a + 224));
        *(float*)((byte*)b + 4) = (float)(uint)(*(int*)((byte*)a + 228));

        return b;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    internal unsafe static bool dms(irr.scene.GraphicObjectBitmap* a) {

        var isSet = false;

        // Any nonzero int at offset 232 reports true.
        if ((*(int*)((byte*)a + 232) != 0)) {
            isSet = true;
        }

        return isSet;
    }

    internal unsafe static irr.core.hd* dmz(irr.core.hd* a, irr.core.cg* other) {
        // Passes the first int of other to cgq and returns a for chaining.
        cgq(a, *((int*)other));
        return a;
    }

    internal unsafe static void dnd(irr.scene.GraphicObjectLabel* a) {
    }

    internal unsafe static void dnf(irr.scene.GraphicObjectLabel* a) {
    }

    internal unsafe static void dnh(irr.scene.GraphicObjectLabel* a, irr.video.SColor color) {
    }

    internal unsafe static void dni(irr.scene.GraphicObjectLabel* a, irr.core.ga* size) {
    }
}
