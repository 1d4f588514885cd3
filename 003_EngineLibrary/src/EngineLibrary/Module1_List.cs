/*
 * Low-level helpers in the Module1 partial class that work on native structures through raw byte
 * offsets and Win32 or native calls. They cover several jobs: choosing and caching the mouse
 * cursor for the event receiver, growing a stored extent so that a box fits, building and copying
 * small float or int records, keeping a growable int array described by three pointers, walking
 * singly linked scene-node and animator lists, allocating fixed buffers of ten records, and
 * filling tagged command-result records. No static state is shared; every helper reads and writes
 * only the memory it is passed, so each pointer must point to a block with the layout its offsets
 * assume. The record initialisers and record copies return the record they wrote, so calls can be
 * chained.
 */
using System;
using irr;
using irr.gui;
using irr.core;
using irr.scene;
using irr.video;
using stringw = irr.core.stringw;
using std;
using c_ushort = System.UInt16;
using v3f = irr.core.vector3df;
using v3d = irr.core.vector3dd;
using JObject = System.IntPtr;
using ELDENIA.DataStore;
using System.Runtime.InteropServices;
using ELDENIA.Arena3D.Design;
using ELDENIA.Structs.Vectors;
using DimensionType = ELDENIA.StdDB.DimensionType;
using HANDLE = System.IntPtr;
using System.Windows.Forms;

namespace EngineLibrary
{
    partial class Module1
    {
        /// <summary>
        /// Clears a mouse-state block: four ints at offsets 0 to 12, three floats at 16 to 24 and
        /// two bytes at 32 and 33; bytes 28 to 31 are left as they were.
        /// </summary>
        internal unsafe static CMyIrrlichtEventReceiver.SMouseState* InitMouseState(CMyIrrlichtEventReceiver.SMouseState* a)
        {
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            *(int*)&((byte*)a)[8] = 0;
            *(int*)((byte*)a + 8 + 4) = 0;
            *(float*)((byte*)a + 16) = 0f;
            *(float*)((byte*)a + 16 + 4) = 0f;
            *(float*)((byte*)a + 16 + 8) = 0f;
            *(((byte*)a) + 32) = 0;
            *(((byte*)a) + 33) = 0;
            return a;
        }

        /// <summary>
        /// Picks the cursor for the receiver from the event's two ints at offsets 4 and 8. The
        /// first test uses the handle at receiver offset 312 and goes through cwd, the second uses
        /// the handle at 304 and goes through dve, and otherwise the stored cursor type at 668 is
        /// used. The int at 228 caches the cursor currently applied, so the Win32 calls run only
        /// when it changes.
        /// </summary>
        internal static unsafe void SetCursorOnDockingWindows(CMyIrrlichtEventReceiver* a, SEvent* e)
        {
            // A nonzero result from cwd makes the hand cursor win before dve is ever consulted, so
            // the order of the two tests decides which one takes priority.
            if ((cwd(*(int*)((byte*)a + 312), *(int*)((byte*)e + 4), *(int*)((byte*)e + 8))) != 0)
            {
                if ((*(int*)((byte*)a + 228)) != (int)ECursorType.ECURSOR_HAND)
                {
                    *(int*)((byte*)a + 228) = (int)ECursorType.ECURSOR_HAND;
                    // SetClassLongW with GCLP_HCURSOR changes the class cursor of the window whose
                    // handle is at offset 480, and SetCursor updates the visible cursor right
                    // away. Without the class change, Windows would restore the class cursor on
                    // the next mouse move.
                    SetClassLongW((*(int*)((byte*)a + 480)), (int)(Win32.ClassLongFlags.GCLP_HCURSOR), (*(int*)((byte*)a + 200)));
                    SetCursor((*(int*)((byte*)a + 200)));
                }
                return;
            }
            else
                if (dve(*(int*)((byte*)a + 304), *(int*)((byte*)e + 4), *(int*)((byte*)e + 8)))
                {
                    if ((*(int*)((byte*)a + 228)) != (int)ECursorType.ECURSOR_HAND)
                    {
                        *(int*)((byte*)a + 228) = (int)ECursorType.ECURSOR_HAND;
                        SetClassLongW((*(int*)((byte*)a + 480)), (int)(Win32.ClassLongFlags.GCLP_HCURSOR), (*(int*)((byte*)a + 200)));
                        SetCursor((*(int*)((byte*)a + 200)));
                    }
                    return;
                }
                else
                {
                    // Fallback branch: the cursor type kept at offset 668 selects a handle from a
                    // 4-byte table that starts at offset 196, so type t is read from 196 + 4t.
                    ECursorType cursor = (ECursorType)(*(int*)((byte*)a + 668));

                    if (*(int*)((byte*)a + 228) != (int)cursor)
                    {
                        *(int*)((byte*)a + 228) = (int)cursor;
                        SetClassLongW((*(int*)((byte*)a + 480)), (int)(Win32.ClassLongFlags.GCLP_HCURSOR), (*(int*)((byte*)a + 196 + (int)cursor * 4)));
                        SetCursor((*(int*)((byte*)a + 196 + (int)cursor * 4)));
                    }
                    return;
                }
        }
        /// <summary>
        /// Applies cursor type `cursor` using the same table at 196 + 4 * cursor. Like the fallback
        /// branch above, it does nothing when the cached type at 228 already matches.
        /// </summary>
        internal unsafe static void SetCursorOnce(CMyIrrlichtEventReceiver* a, ECursorType cursor)
        {
            if ((*(int*)((byte*)a + 228)) != (int)cursor)
            {
                *(int*)((byte*)a + 228) = (int)cursor;
                SetClassLongW((*(int*)((byte*)a + 480)), (int)(Win32.ClassLongFlags.GCLP_HCURSOR), (*(int*)((byte*)a + 196 + (int)cursor * 4)));
                SetCursor((*(int*)((byte*)a + 196 + (int)cursor * 4)));
            }
            return;
        }

        /// <summary>
        /// Frees the record buffer whose pointer sits at offset 0 (via fmf) when that pointer is
        /// nonzero. When bit 0 of b is set, it also passes the list object itself to delete. It
        /// returns a in both cases, so after a deleting call the caller must not touch a again.
        /// </summary>
        internal unsafe static void* DeleteNodeItemsChangedList(ci* a, uint b)
        {
            uint c = (uint)(*(int*)a);
            if ((*(int*)a) != 0)
            {
                fmf((void*)c);
            }
            if ((b & 1u) != 0)
            {
                delete((void*)a);
            }
            return (void*)a;
        }

        /// <summary>
        /// The line pattern is stored as an int at offset 188 of the node; GetLinePattern reads the
        /// same slot back.
        /// </summary>
        internal unsafe static void SetLinePattern(irr.scene.CSceneNodeWithLine* a, EDT_LINE_PATTERN pattern)
        {
            *(int*)((byte*)a + 188) = (int)pattern;
        }

        internal unsafe static EDT_LINE_PATTERN GetLinePattern(irr.scene.CSceneNodeWithLine* a)
        {
            return *(EDT_LINE_PATTERN*)((byte*)a + 188);
        }

        /// <summary>
        /// Copies four consecutive floats from b to a and returns a.
        /// </summary>
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        internal unsafe static irr.core.gk* CopyRectf(irr.core.gk* a, irr.core.gk* b)
        {
            *(float*)a = *(float*)b;
            *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4);
            *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8);
            *(float*)((byte*)a + 8 + 4) = *(float*)((byte*)b + 8 + 4);
            return a;
        }

        /// <summary>
        /// Copies six consecutive floats, two groups of three, from b to a.
        /// </summary>
        internal unsafe static irr.core.hl* CopyLine(irr.core.hl* a, irr.core.hl* b)
        {
            *(float*)a = *(float*)b;
            *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4);
            *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8);
            *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12);
            *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)b + 12 + 4);
            *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)b + 12 + 8);
            return a;
        }

        /// <summary>
        /// Zeroes only the three floats at offsets 12 to 20; the three ints at 0 to 8 are left for
        /// the caller to set.
        /// </summary>
        internal unsafe static NodeItemInfo* InitNodeItemInfo(NodeItemInfo* a)
        {
            *(float*)((byte*)a + 12) = 0f;
            *(float*)((byte*)a + 12 + 4) = 0f;
            *(float*)((byte*)a + 12 + 8) = 0f;
            return a;
        }

        /// <summary>
        /// Copies three ints followed by three floats, the full 24 bytes that InitNodeItemInfo
        /// touches in part.
        /// </summary>
        internal unsafe static NodeItemInfo* CopyNodeItemInfo(NodeItemInfo* a, NodeItemInfo* b)
        {
            *(int*)a = *(int*)b;
            *(int*)((byte*)a + 4) = *(int*)((byte*)b + 4);
            *(int*)((byte*)a + 8) = *(int*)((byte*)b + 8);
            *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12);
            *(float*)((byte*)a + 12 + 4) = *(float*)((byte*)b + 12 + 4);
            *(float*)((byte*)a + 12 + 8) = *(float*)((byte*)b + 12 + 8);
            return a;
        }

        internal unsafe static void OnRelationsChanged(CMyIrrlichtEventReceiver* a, Relations* rels)
        {
            return;
        }

        /// <summary>
        /// Rewrites the wide string in place, turning each backslash into a forward slash. The
        /// length comes from SysStringLen, so the walk covers exactly that many 2-byte units. For
        /// an empty string the end pointer equals the start and the loop never runs.
        /// </summary>
        internal unsafe static void ReplaceBackslashes(CMyIrrlichtEventReceiver* a, char** @string)
        {
            uint b = SysStringLen((*(int*)@string));
            ushort* i;
            ushort* c = (*(ushort**)@string);
            // d is one past the last character: start + 2 * length bytes. For example, a
            // 5-character string starting at 1000 ends at 1010.
            ushort* d = (ushort*)((int)(b * 2u) + (byte*)c);
            i = c;
            if ((i) < (d))
            {
                do
                {
                    if ((*(c_ushort*)i) == '\\')
                    {
                        *(c_ushort*)i = '/';
                    }
                    i = (ushort*)((byte*)i + 2);
                }
                while ((i) < (d));
            }
            return;
        }
        /// <summary>
        /// Grows the extent float at offset 588 in whole steps until half of it covers the box. It
        /// returns true only when it changed the value and passed it to dun. When the int at 560
        /// equals 2 it returns false and changes nothing.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool ZoomToContainBox(CMyIrrlichtEventReceiver* a, irr.core.ca* boxToContain, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool bMoving)
        {
            if (*(int*)((byte*)a + 560) == 2)
            {
                return false;
            }
            // On a fresh, non-moving call, the extent is first reset to the base value at offset
            // 164, so growth starts from the base rather than from the previous result.
            if (bMoving == false)
            {
                *(float*)((byte*)a + 588) = *(float*)((byte*)a + 164);
            }
            float b;
            // d is half the current extent. Each of the four box values below is measured against
            // it.
            double d = (*(float*)((byte*)a + 588)) * 0.5;
            float e;
            float f;
            float g;
            float i;
            double m;
            float n;
            double o;
            float p;
            double r;
            float s;
            // b becomes the largest of 0, box[12] - d, box[20] - d, -box[0] - d and -box[8] - d,
            // so b is never negative and counts how far the box sticks out past the half extent.
            double t = ((*(float*)((byte*)boxToContain + 12)) - d);
            if ((0.0f) > t)
            {
                s = (float)0;
            }
            else
            {
                s = (float)t;
            }
            b = s;
            r = ((*(float*)((byte*)boxToContain + 20)) - d);
            if (((double)b) > r)
            {
                p = (float)(double)b;
            }
            else
            {
                p = (float)r;
            }
            b = p;
            o = (-(*(float*)((byte*)boxToContain)) - d);
            if (((double)b) > o)
            {
                n = (float)(double)b;
            }
            else
            {
                n = (float)o;
            }
            b = n;
            m = (-(*(float*)((byte*)boxToContain + 8)) - d);
            if (((double)b) > m)
            {
                i = (float)(double)b;
            }
            else
            {
                i = (float)m;
            }
            b = i;
            // b is zero only when nothing sticks out. In that case a non-moving call puts the
            // extent back to the base at 164 and passes it to dun, while a moving call keeps the
            // current extent.
            if (0.0f == b)
            {
                if (bMoving == false)
                {
                    g = *(float*)((byte*)a + 164);
                    *(float*)((byte*)a + 588) = g;
                    dun((*(int*)((byte*)a + 608)), g);
                }
                return false;
            }
            // The step size e is the uint at 584 times the float at 580.
            e = ((float)(double)(*(uint*)((byte*)a + 584))) * (*(float*)((byte*)a + 580));
            // j is b divided by e, rounded up: truncation gives the whole count, and the check
            // below adds one when a remainder is left.
            int j = (int)(b / e);
            double h = (j) * e;
            if ((b) > (h))
            {
                j = j + 1;
            }
            // The extent grows by 2 * e * j because both halves must move out. Example: extent 10
            // gives d = 5; box[12] = 8 gives b = 3; step counts 2 and 1.0 give e = 2; j is 1, then
            // 2 since 3 > 2; the new extent is 2 * 2 * 2 + 10 = 18.
            f = (float)(e * 2.0 * (j) + (*(float*)((byte*)a + 588)));
            *(float*)((byte*)a + 588) = f;
            dun((*(int*)((byte*)a + 608)), f);
            return true;
        }

        /// <summary>
        /// Fills b with two angles derived from a, each scaled by bdu and wrapped into [0, 360).
        /// The Y slot gets atan2(x, z), the X slot gets atan2(sqrt(x² + z²), y) minus 90, and Z is
        /// 0. b's X and Z are zeroed before a is read, so a and b must be different records.
        /// </summary>
        internal unsafe static irr.core.bz* GetHorizontalAngle(irr.core.bz* a, irr.core.bz* b)
        {
            *(float*)b = 0.0f;
            *(float*)((byte*)b + 8) = 0.0f;
            float c;
            float y = (float)(Math.Atan2((double)(*(float*)a), (double)(*(float*)((byte*)a + 8))) * bdu);
            *(float*)((byte*)b + 4) = y;
            // A single correction is applied on each side. For example, a scaled value of -30
            // becomes 330, and 370 becomes 10; anything more than one turn out of range stays out
            // of range.
            if ((0.0f) > y)
            {
                *(float*)((byte*)b + 4) = y + 360.0f;
            }
            if (360.0f <= (*(float*)((byte*)b + 4)))
            {
                *(float*)((byte*)b + 4) = *(float*)((byte*)b + 4) - 360.0f;
            }
            double d = *(float*)((byte*)a + 8);
            double e = *(float*)a;
            c = (float)(Math.Atan2((double)(float)Math.Sqrt((float)(((d) * (d)) + ((e) * (e)))), (double)(*(float*)((byte*)a + 4))) * bdu - 90.0);
            *(float*)b = c;
            if ((0.0f) > c)
            {
                *(float*)b = c + 360.0f;
            }
            if (360.0f <= (*(float*)b))
            {
                *(float*)b = *(float*)b - 360.0f;
            }
            return b;
        }

        /// <summary>
        /// Zeroes the two ints of the pair.
        /// </summary>
        internal unsafe static cj* InitVector2i(cj* a)
        {
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            return a;
        }

        /// <summary>
        /// Writes a minus other into b, one component at a time. Each component is read before it
        /// is written, so b may be the same record as a.
        /// </summary>
        internal unsafe static cj* SubtractVector2i(cj* a, cj* b, cj* other)
        {
            *(int*)b = *(int*)a - *(int*)other;
            *(int*)((byte*)b + 4) = *(int*)((byte*)a + 4) - *(int*)((byte*)other + 4);
            return b;
        }

        /// <summary>
        /// The stored count is the int at offset 8 of the list header, read directly and not
        /// counted by walking the nodes.
        /// </summary>
        internal unsafe static uint GetSceneNodeListSize(gh* a)
        {
            return (uint)System.Runtime.InteropServices.Marshal.ReadInt32((IntPtr)((byte*)a + 8));
        }
        /// <summary>
        /// The begin iterator holds the first node pointer from header offset 0. The end iterator
        /// is always a null pointer, which is why walking stops when a node's next link is 0.
        /// </summary>
        internal unsafe static gh.ConstIterator* GetSceneNodeListBegin(gh* a, gh.ConstIterator* b)
        {
            *(int*)b = *(int*)a;
            return b;
        }

        internal unsafe static gh.ConstIterator* GetSceneNodeListEnd(gh* a, gh.ConstIterator* b)
        {
            *(int*)b = 0;
            return b;
        }

        /// <summary>
        /// Reads the node pointer at header offset 4, the last node of the animator list.
        /// </summary>
        internal unsafe static gg.ConstIterator* GetAnimatorListLast(gg* a, gg.ConstIterator* b)
        {
            *(int*)b = *(int*)((byte*)a + 4);
            return b;
        }

        /// <summary>
        /// The element is stored 8 bytes into each list node, after the link fields, so the
        /// returned address is node + 8. GetSceneNode uses the same layout.
        /// </summary>
        internal unsafe static ISceneNodeAnimator** GetAnimator(gg.ConstIterator* a)
        {
            return (ISceneNodeAnimator**)((*(int*)a) + 8);
        }

        internal unsafe static gh.ConstIterator* InitSceneNodeIterator(gh.ConstIterator* a, gh.Iterator* iter)
        {
            *(int*)a = *(int*)iter;
            return a;
        }
        /// <summary>
        /// Two iterators differ when their node pointers differ. For example, an iterator past the
        /// last node holds 0 and compares equal to GetSceneNodeListEnd.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IteratorsDiffer(gh.ConstIterator* a, gh.ConstIterator* other)
        {
            bool bRes;
            if ((*(int*)a) == (*(int*)other))
            {
                bRes = false;
            }
            else
            {
                bRes = true;
            }
            return bRes;
        }
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IteratorsDiffer(gh.ConstIterator* a, gh.Iterator* other)
        {
            bool bRes;
            if ((*(int*)a) == (*(int*)other))
            {
                bRes = false;
            }
            else
            {
                bRes = true;
            }
            return bRes;
        }

        internal unsafe static ISceneNode** GetSceneNode(gh.ConstIterator* a)
        {
            return (ISceneNode**)((*(int*)a) + 8);
        }

        /// <summary>
        /// Sets the first three floats to 0 and the next three to 1, giving the pair (0,0,0) and
        /// (1,1,1).
        /// </summary>
        internal unsafe static irr.core.hl* InitLine(irr.core.hl* a)
        {
            *(float*)a = 0.0f;
            *(float*)((byte*)a + 4) = 0.0f;
            *(float*)((byte*)a + 8) = 0.0f;
            *(float*)((byte*)a + 12) = 1.0f;
            *(float*)((byte*)a + 12 + 4) = 1.0f;
            *(float*)((byte*)a + 12 + 8) = 1.0f;
            return a;
        }

        /// <summary>
        /// The int vector keeps three pointers: first element at 0, one past the last element at 4,
        /// and end of storage at 8. All three at zero means an empty vector with no buffer.
        /// </summary>
        internal unsafe static db* InitIntVector(db* a)
        {
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            *(int*)((byte*)a + 8) = 0;
            return a;
        }

        /// <summary>
        /// When a buffer exists, it calls fnu and then releases the buffer with delete, and it
        /// always zeroes all three pointers so the vector can be reused. TidyIntVector below
        /// follows the same steps.
        /// </summary>
        internal unsafe static void ClearIntVector(db* a)
        {
            if ((*(int*)a) != 0)
            {
                fnu((_Container_base0*)a);
                int* ptr = (*(int**)a);
                delete((void*)(ptr));
            }
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            *(int*)((byte*)a + 8) = 0;
        }

        internal unsafe static uint IntVectorSize(db* a)
        {
            // The element count is the byte distance divided by 4. For example, first = 1000 and
            // last = 1012 give 3.
            return (uint)((System.Runtime.InteropServices.Marshal.ReadInt32((IntPtr)((byte*)a + 4)) - (*(int*)a)) >> 2);
        }
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IntVectorEmpty(db* a)
        {
            return (*(int*)a) == (*(int*)((byte*)a + 4));
        }

        /// <summary>
        /// Appends *_Val, growing the buffer through enm when last has reached the end of storage.
        /// </summary>
        internal unsafe static void IntVectorPushBack(db* a, int* _Val)
        {
            uint c = (uint)(*(int*)((byte*)a + 4));
            // When _Val points into the vector's own elements, its index is recorded before enm
            // can move the storage, and the source is then found again from the new first pointer.
            // Copying straight from _Val after a move would read freed memory.
            if (!((uint)_Val >= c) && !((uint)(*(int*)a) > (uint)_Val))
            {
                // n is the element index of _Val. For example, first = 1000 and _Val = 1008 give n
                // = 2.
                int n = (int)(((int)_Val - (*(int*)a)) >> 2);
                if ((int)c == (*(int*)((byte*)a + 8)))
                {
                    enm(a, 1);
                }
                int* k = n + (*(int**)a);
                int* d = *(int**)((byte*)a + 4);
                // The catch block only calls delete on the target slot and rethrows, so last is
                // not advanced when the copy fails.
                try
                {
                    if (null != d)
                    {
                        *d = *k;
                    }
                }
                catch
                {
                    delete((void*)d, (void*)d);
                    throw;
                }
                *(int*)((byte*)a + 4) = *(int*)((byte*)a + 4) + 4;
            }
            else
            {
                if ((int)c == (*(int*)((byte*)a + 8)))
                {
                    enm(a, 1);
                }
                int* d = *(int**)((byte*)a + 4);
                try
                {
                    if (null != d)
                    {
                        *d = *(_Val);
                    }
                }
                catch
                {
                    delete((void*)d, (void*)d);
                    throw;
                }
                *(int*)((byte*)a + 4) = *(int*)((byte*)a + 4) + 4;
            }
            return;
        }

        /// <summary>
        /// Sets the int at offset 4 to 10 and offset 8 to -1, and stores at offset 0 an 80-byte
        /// buffer from fme holding ten 8-byte records. If fme returns null, a null buffer pointer
        /// is stored. If an exception occurs, the buffer is released with fmf and the exception is
        /// rethrown.
        /// </summary>
        internal unsafe static ci* InitNodeItemsChangedList(ci* a)
        {
            *(int*)((byte*)a + 4) = 10;
            SNodeItemsChanged* c = (SNodeItemsChanged*)fme(0x50u);
            SNodeItemsChanged* result;
            try
            {
                if (null != c)
                {
                    void* e = c;
                    // f counts down from 9 to 0, so the loop runs ten times and clears 10 × 8 = 80
                    // bytes, exactly the allocated size.
                    int f = 9;
                    do
                    {
                        *(int*)e = 0;
                        *(int*)((byte*)e + 4) = 0;
                        e = (void*)((int*)e + 2);
                        f = f - 1;
                    }
                    while ((f) >= 0);
                    result = c;
                }
                else
                {
                    result = null;
                }
            }
            catch
            {
                fmf((void*)c);
                throw;
            }
            *(int*)a = (int)result;
            *(int*)((byte*)a + 8) = -1;
            return a;
        }

        /// <summary>
        /// Releases the buffer at offset 0 through fmf when it is nonzero; the pointer itself is
        /// left in the record.
        /// </summary>
        internal unsafe static void FreeNodeItemsChangedList(ci* a)
        {
            uint b = (uint)(*(int*)a);
            if ((*((int*)a)) != 0)
            {
                fmf((void*)b);
            }
        }

        /// <summary>
        /// Same pattern with a 160-byte buffer of ten 16-byte records. In each record the first int
        /// is set to 0 and the next two to -1; the fourth int is not written.
        /// </summary>
        internal unsafe static kc* InitChangedGraphicObjectList(kc* a)
        {
            *(int*)((byte*)a + 4) = 10;
            SChangedGraphicObject* c = (SChangedGraphicObject*)fme(160u);
            SChangedGraphicObject* result;
            try
            {
                if (c != null)
                {
                    int e = 9;
                    // f starts 8 bytes into each record, so offsets -8, -4 and 0 are the record's
                    // first three ints. For example, record 3 starts at 48, so bytes 48, 52 and 56
                    // are written.
                    SChangedGraphicObject* f = (SChangedGraphicObject*)((byte*)c + 8);
                    do
                    {
                        *(int*)((byte*)f - 8) = 0;
                        *(int*)((byte*)f - 4) = -1;
                        *(int*)((byte*)f) = -1;
                        f = (SChangedGraphicObject*)((byte*)f + 16);
                        e = e - 1;
                    }
                    while ((e) >= 0);
                    result = c;
                }
                else
                {
                    result = null;
                }
            }
            catch
            {
                fmf((void*)c);
                throw;
            }
            *(int*)a = (int)result;
            *(int*)((byte*)a + 8) = -1;
            return a;
        }

        /// <summary>
        /// Allocates the same 80-byte buffer and header values as InitNodeItemsChangedList, but
        /// does not clear the buffer and does not check whether the allocation returned null.
        /// </summary>
        internal unsafe static kb* InitGraphicObjectLineList(kb* a)
        {
            *(int*)((byte*)a + 4) = 10;
            *(int*)a = (int)fme(0x50u);
            *(int*)((byte*)a + 8) = -1;
            return a;
        }

        internal unsafe static kd* InitIntIterator(kd* a)
        {
            *(int*)a = 0;
            return a;
        }

        /// <summary>
        /// Moves the iterator back one int, which is 4 bytes. DecrementIntConstIterator below does
        /// the same.
        /// </summary>
        internal unsafe static kd* DecrementIntIterator(kd* a)
        {
            *(int*)a = *(int*)a + -4;
            return a;
        }

        /// <summary>
        /// Replaces a's contents with other's by first calling cjw on a, then calling ckz once per
        /// node of other with the element address at node + 8. The walk follows the next pointer at
        /// offset 0 of each node. Assigning a list to itself is skipped, since the first call would
        /// otherwise run on the list still being read.
        /// </summary>
        internal unsafe static void AssignSceneNodeList(gh* a, gh* other)
        {
            if ((other) != (a))
            {
                cjw(a);
                gh.SKListNode* b = *(((gh.SKListNode**)other));
                while (b != null)
                {
                    ckz(a, (ISceneNode**)((byte*)b + 8));
                    b = *((gh.SKListNode**)b);
                }
            }
            return;
        }

        internal unsafe static gg.ConstIterator* InitAnimatorIterator(gg.ConstIterator* a, gg.SKListNode* begin)
        {
            *(int*)a = (int)begin;
            return a;
        }

        internal unsafe static gh.ConstIterator* InitSceneNodeIterator(gh.ConstIterator* a, gh.SKListNode* begin)
        {
            *(int*)a = (int)begin;
            return a;
        }

        internal unsafe static void DestroyVectorRange(db* a, int* _First, int* _Last)
        {
        }
        /// <summary>
        /// True only for first &lt;= _Ptr &lt; last. PushBack uses this range test to spot an
        /// argument that aliases the vector's own storage.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IntVectorContains(db* a, int* _Ptr)
        {
            bool bRes;
            if (!((_Ptr) >= (*(int**)((byte*)a + 4)))
                && !((*(int**)a) > (_Ptr))
                )
            {
                bRes = true;
            }
            else
            {
                bRes = false;
            }
            return bRes;
        }

        internal unsafe static void TidyIntVector(db* a)
        {
            if ((*(int*)a) != 0)
            {
                fnu((_Container_base0*)a);
                int* ptr = (*(int**)a);
                delete((void*)(ptr));
            }
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            *(int*)((byte*)a + 8) = 0;
        }

        internal unsafe static void OrphanVectorRange(db* a, int* b, int* c)
        {
        }

        /// <summary>
        /// Zeroes the three vector pointers. The allocator argument is not read.
        /// </summary>
        internal unsafe static dk* InitIntVectorVal(dk* a, dr* _Al)
        {
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            *(int*)((byte*)a + 8) = 0;
            return a;
        }

        internal unsafe static void DestroyIntVectorVal(dk* a)
        {
        }

        internal unsafe static dr* InitIntAllocator(dr* a)
        {
            return a;
        }
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        internal unsafe static dr* AssignIntAllocator(dr* a, dr* b)
        {
            return a;
        }

        internal unsafe static kg* InitIntConstIterator(kg* a)
        {
            *(int*)a = 0;
            return a;
        }

        internal unsafe static kg* DecrementIntConstIterator(kg* a)
        {
            *(int*)a = *(int*)a + -4;
            return a;
        }

        /// <summary>
        /// Capacity is (end of storage - first) / 4. For example, a buffer from 1000 to 1040 holds
        /// 10 ints.
        /// </summary>
        internal unsafe static uint IntVectorCapacity(db* a)
        {
            return (uint)((System.Runtime.InteropServices.Marshal.ReadInt32((IntPtr)((byte*)a + 8)) - (*(int*)a))  >> 2);
        }

        /// <summary>
        /// The maximum is 4294967292 / 4 = 1073741823 elements, the largest count whose byte size
        /// still fits in 32 bits.
        /// </summary>
        internal unsafe static uint IntVectorMaxSize(db* a)
        {
            return (uint)4294967292u >> 2;
        }

        /// <summary>
        /// Returns the capacity to grow to: the current capacity plus half of it, but never less
        /// than _Count. For example, capacity 10 with _Count 11 gives 15, and capacity 10 with
        /// _Count 20 gives 20.
        /// </summary>
        internal unsafe static uint IntVectorGrowTo(db* a, uint _Count)
        {
            uint bRes;
            uint b = (uint)((System.Runtime.InteropServices.Marshal.ReadInt32((IntPtr)((byte*)a + 8)) - (*(int*)a)) >> 2);
            uint c = b >> 1;
            // If adding half the capacity would pass the maximum element count, the proposal drops
            // to 0 and _Count is used instead. An empty buffer also proposes 0 + 0 = 0.
            if (((4294967292u >> 2) - c) < (b))
            {
                bRes = 0u;
            }
            else
            {
                bRes = c + b;
            }
            uint d = bRes;
            if ((bRes) < (_Count))
            {
                d = _Count;
            }
            return d;
        }

        /// <summary>
        /// Passes the pointer to delete; the count argument is not used.
        /// </summary>
        internal unsafe static void DeallocateInts(dr* a, int* _Ptr, uint __unnamed001)
        {
            delete((void*)_Ptr);
        }

        /// <summary>
        /// Forwards the element count to eoh with a second argument of 0.
        /// </summary>
        internal unsafe static int* AllocateInts(dr* a, uint _Count)
        {
            return eoh(_Count, 0);
        }

        internal unsafe static uint IntAllocatorMaxSize(dr* a)
        {
            return 4294967292u >> 2;
        }

        internal unsafe static int* ForwardInt(int* _Val)
        {
            return _Val;
        }

        /// <summary>
        /// Writes *_Src into _Pdest only when the destination is not null. The catch block calls
        /// the two-argument delete on the destination and rethrows. The constructor helpers further
        /// down follow the same shape.
        /// </summary>
        internal unsafe static void ConstructIntValue(dr* _Alval, int* _Pdest, int* _Src)
        {
            int* e = _Pdest;
            try
            {
                if (null != _Pdest)
                {
                    *(int*)_Pdest = *(int*)_Src;
                }
            }
            catch
            {
                delete((void*)e, (void*)_Pdest);
                throw;
            }
        }

        internal unsafe static void CopyConstructIntValue(dr* _Alval, int* _Pdest, int* _Src)
        {
            int* b;
            void* place = (void*)_Pdest;
            b = _Pdest;
            try
            {
                if (null != _Pdest)
                {
                    *(int*)_Pdest = *(int*)_Src;
                }
            }
            catch
            {
                delete((void*)b, place);
                throw;
            }
        }

        /// <summary>
        /// Moves the ints in [_First, _Last) with memmove, so overlapping ranges are copied
        /// correctly. It returns one past the last int written; for example, 3 ints to address 2000
        /// give 12 bytes and a return value of 2012. The other range copies in this file work the
        /// same way.
        /// </summary>
        internal unsafe static int* CopyInts(int* _First, int* _Last, int* _Dest)
        {
            uint byteCount = (uint)((_Last - _First) * 4);
            memmove((void*)_Dest, (void*)_First, byteCount);
            return (int*)((byte*)_Dest + byteCount);
        }

        internal unsafe static void DestroyIntRange(int* _First, int* _Last, dr* _Al)
        {
        }

        internal unsafe static int* MoveIntsIntoVector(db* a, int* _First, int* _Last, int* _Ptr)
        {
            int* bRes;
            uint byteCount = (uint)((_Last - _First) * 4);
            memmove((void*)_Ptr, (void*)_First, byteCount);
            bRes = (int*)((byte*)_Ptr + byteCount);
            return bRes;
        }

        internal unsafe static void AllocatorConstructInt(dr* a, int* _Ptr, int* _Val)
        {
            int* b;
            void* place = (void*)_Ptr;
            b = _Ptr;
            try
            {
                if (_Ptr != null)
                {
                    *(int*)_Ptr = *(int*)_Val;
                }
            }
            catch
            {
                delete((void*)b, place);
                throw;
            }
        }

        internal unsafe static int* UncheckedIntPointer(int* _Arg)
        {
            int* bRes;
            bRes = _Arg;
            return bRes;
        }

        internal unsafe static void AllocatorMoveConstructInt(dr* a, int* _Ptr, int* _Val)
        {
            int* b = _Ptr;
            try
            {
                if (_Ptr != null)
                {
                    *(int*)_Ptr = *(int*)_Val;
                }
            }
            catch
            {
                delete((void*)b, (void*)(_Ptr));
                throw;
            }
        }

        internal unsafe static int* AddressOfInt(int* _Arg)
        {
            int* bRes;
            bRes = _Arg;
            return bRes;
        }

        /// <summary>
        /// Returns a default tag value; the two pointers are not read.
        /// </summary>
        internal unsafe static _Scalar_ptr_iterator_tag GetPointerCategory(int* a, int* b)
        {
            _Scalar_ptr_iterator_tag c = default(_Scalar_ptr_iterator_tag);
            return c;
        }

        internal unsafe static int* CopyInts(int* _First, int* _Last, int* _Dest, _Scalar_ptr_iterator_tag __unnamed003)
        {
            int* bRes;
            uint byteCount = (uint)((_Last - _First) * 4);
            memmove((void*)_Dest, (void*)_First, byteCount);
            bRes = (int*)((byte*)_Dest + byteCount);
            return bRes;
        }

        internal unsafe static void DestroyIntRange(int* _First, int* _Last, dr* _Al, _Scalar_ptr_iterator_tag __unnamed003)
        {
        }

        internal unsafe static int* UninitializedCopyInts(int* _First, int* _Last, int* _Dest, dr* _Al)
        {
            int* bRes;
            uint byteCount = (uint)((_Last - _First) * 4);
            memmove((void*)_Dest, (void*)_First, byteCount);
            bRes = (int*)((byte*)_Dest + byteCount);
            return bRes;
        }

        internal unsafe static void ConstructInt(int* _Ptr, int* _Val)
        {
            int* b;
            void* place = (void*)_Ptr;
            b = _Ptr;
            try
            {
                if (_Ptr != null)
                {
                    *(int*)_Ptr = *(int*)_Val;
                }
            }
            catch
            {
                delete((void*)b, place);
                throw;
            }
        }

        /// <summary>
        /// Always returns null; the argument is ignored.
        /// </summary>
        internal unsafe static int* NullIntPointer(int* a)
        {
            return null;
        }

        internal unsafe static int* UninitializedMoveInts(int* _First, int* _Last, int* _Dest, dr* __unnamed003, int* __unnamed004, _Scalar_ptr_iterator_tag __unnamed005)
        {
            int* bRes;
            uint byteCount = (uint)((_Last - _First) * 4);
            memmove((void*)_Dest, (void*)_First, byteCount);
            bRes = (int*)((byte*)_Dest + byteCount);
            return bRes;
        }
        /// <summary>
        /// Button state is a bit mask at offset 0x10 of the mouse input. Bit 0 is left, bit 1 is
        /// right and bit 2 is middle, so a mask of 5 reports the left and middle buttons.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IsMiddleButtonPressed(SEvent.SMouseInput* a)
        {
            bool bRes;
            bRes = ((*(uint*)((byte*)a + 0x10) >> 2) & 1u) != 0;
            return bRes;
        }
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IsRightButtonPressed(SEvent.SMouseInput* a)
        {
            bool bRes;
            uint b = (*(uint*)((byte*)a + 0x10) >> 1);
            bRes = (b & 1u) != 0;
            return bRes;
        }
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool IsLeftButtonPressed(SEvent.SMouseInput* a)
        {
            bool bRes;
            bRes = (*(uint*)((byte*)a + 0x10) & 1u) != 0;
            return bRes;
        }
        /// <summary>
        /// Compares through clc with a fixed tolerance of 1E-06.
        /// </summary>
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        internal unsafe static bool VectorEquals(irr.core.bz* a, irr.core.bz* other)
        {
            return clc(a, other, 1E-06f);
        }

        /// <summary>
        /// Float wrappers over System.Math, which works in double; each result is narrowed back to
        /// float.
        /// </summary>
        internal static float abs(float _X)
        {
            return (float)Math.Abs(_X);
        }

        /// <summary>
        /// Zeroes three floats and the two ints at offsets 12 and 16. The int at 12 is the buffer
        /// that FreeMultiVectors later releases.
        /// </summary>
        internal unsafe static SMultiVectors* InitMultiVectors(SMultiVectors* a)
        {
            *(float*)a = 0.0f;
            *(float*)((byte*)a + 4) = 0.0f;
            *(float*)((byte*)a + 8) = 0.0f;
            *(int*)&((byte*)a)[12] = 0;
            *(int*)&((byte*)a)[16] = 0;
            return a;
        }

        /// <summary>
        /// Zeroes three ints.
        /// </summary>
        internal unsafe static irr.video.SExposedVideoData* InitExposedVideoData(irr.video.SExposedVideoData* a)
        {
            *(int*)a = 0;
            *(int*)((byte*)a + 4) = 0;
            *(int*)((byte*)a + 8) = 0;
            return a;
        }

        /// <summary>
        /// Copies four consecutive floats.
        /// </summary>
        internal unsafe static irr.core.hn* CopyPlane(irr.core.hn* a, irr.core.hn* b)
        {
            *(float*)a = *(float*)b;
            *(float*)((byte*)a + 4) = *(float*)((byte*)b + 4);
            *(float*)((byte*)a + 8) = *(float*)((byte*)b + 8);
            *(float*)((byte*)a + 12) = *(float*)((byte*)b + 12);
            return a;
        }

        /// <summary>
        /// Returns the pointer to the larger value. b is chosen only when *a &lt; *b strictly, so
        /// ties return a, and so does any comparison with NaN.
        /// </summary>
        internal unsafe static float* MaxFloat(float* a, float* b)
        {
            float* bRes;
            bRes = a;
            if ((*(float*)a) < (*(float*)b))
            {
                bRes = b;
            }
            return bRes;
        }

        /// <summary>
        /// Fixed offsets within the node: the animator list header at 144, the child list header at
        /// 128, and, in GetParent, the parent pointer at 124.
        /// </summary>
        internal unsafe static gg* GetAnimators(ISceneNode* a)
        {
            return (gg*)((byte*)a + 144);
        }

        internal unsafe static gh* GetChildren(ISceneNode* a)
        {
            return (gh*)((byte*)a + 128);
        }

        /// <summary>
        /// Sets the first three floats to (0, 1, 0) and derives the fourth from them. With these
        /// values, square is 0 and the fourth float is -((0 + 0) * 1 + 0) = 0.
        /// </summary>
        internal unsafe static hn* InitPlane(hn* a)
        {
            *(float*)a = 0.0f;
            *(float*)((byte*)a + 4) = 1.0f;
            *(float*)((byte*)a + 8) = 0.0f;
            double square = *(float*)((byte*)a + 8) * *(float*)((byte*)a + 8);
            *(float*)((byte*)a + 12) = -(float)((float)((square + *(float*)a) * *(float*)((byte*)a + 4)) + (float)(square));
            return a;
        }

        /// <summary>
        /// Copies the floats at byte offsets 48, 52 and 56 into b.
        /// </summary>
        internal unsafe static irr.core.bz* GetTranslation(irr.core.cb* a, irr.core.bz* b)
        {
            float c;
            float e = *(float*)((byte*)a + 48);
            float d = *(float*)((byte*)a + 52);
            c = *(float*)((byte*)a + 56);
            *(float*)b = e;
            *(float*)((byte*)b + 4) = d;
            *(float*)((byte*)b + 8) = c;
            return b;
        }

        /// <summary>
        /// Frees the buffer at offset 12 and clears the pointer, so a second call finds 0 and does
        /// nothing.
        /// </summary>
        internal unsafe static void FreeMultiVectors(SMultiVectors* a)
        {
            uint b = (uint)(*(int*)((byte*)a + 12));
            if ((*(int*)((byte*)a + 12)) != 0)
            {
                fmf((void*)b);
                *(int*)((byte*)a + 12) = 0;
            }
        }

        internal unsafe static ISceneNode* GetParent(ISceneNode* a)
        {
            return (*(ISceneNode**)((byte*)a + 124));
        }

        internal static float tanf(float _X)
        {
            return (float)Math.Tan((float)_X);
        }

        internal static float tan(float _X)
        {
            return (float)Math.Tan((float)_X);
        }

        internal static float atanf(float _X)
        {
            return (float)Math.Atan(_X);
        }

        internal static float atan(float _X)
        {
            return (float)Math.Atan(_X);
        }

        /// <summary>
        /// Zeroes four consecutive floats.
        /// </summary>
        internal unsafe static gk* InitRectf(gk* a)
        {
            *(float*)a = 0.0f;
            *(float*)((byte*)a + 4) = 0.0f;
            *(float*)((byte*)a + 8) = 0.0f;
            *(float*)((byte*)a + 8 + 4) = 0.0f;
            return a;
        }

        /// <summary>
        /// Copies three floats starting at offset 336 of the line object.
        /// </summary>
        internal unsafe static irr.core.bz* GetLinePosition(irr.scene.GraphicObjectLine* a, irr.core.bz* b)
        {
            *(float*)b = *(float*)((byte*)a + 336);
            *(float*)((byte*)b + 4) = *(float*)((byte*)a + 336 + 4);
            *(float*)((byte*)b + 8) = *(float*)((byte*)a + 336 + 8);
            return b;
        }

        /// <summary>
        /// Command results begin with a type tag int: 0 for the plain result, 1 for an int, 2 for
        /// one vector, 3 for two vectors and 4 for bitmap data. The payload follows at offset 4.
        /// </summary>
        internal unsafe static EngineLibrary.CUCommandResult* InitCommandResult(EngineLibrary.CUCommandResult* a)
        {
            *(int*)a = 0;
            return a;
        }

        internal unsafe static EngineLibrary.CUCommandResultInt* InitCommandResultInt(EngineLibrary.CUCommandResultInt* a, int result)
        {
            *(int*)a = 1;
            *(int*)((byte*)a + 4) = result;
            return a;
        }

        /// <summary>
        /// The vector slot is zeroed and then overwritten with the three floats from vect, at
        /// offsets 4 to 12.
        /// </summary>
        internal unsafe static EngineLibrary.CUCommandResult3DVector* InitCommandResult3DVector(EngineLibrary.CUCommandResult3DVector* a, irr.core.bz* vect)
        {
            *(float*)((byte*)a + 4) = 0.0f;
            *(float*)((byte*)a + 4 + 4) = 0.0f;
            *(float*)((byte*)a + 4 + 8) = 0.0f;
            *(int*)a = 2;
            *(float*)((byte*)a + 4) = *(float*)vect;
            *(float*)((byte*)a + 8) = *(float*)((byte*)vect + 4);
            *(float*)((byte*)a + 12) = *(float*)((byte*)vect + 8);
            return a;
        }

        /// <summary>
        /// Layout: the data pointer as an int at 4, width at 8, height at 12 and colour format at
        /// 16. The tag is written last.
        /// </summary>
        internal unsafe static EngineLibrary.CUCommandResultBitmapData* InitCommandResultBitmapData(EngineLibrary.CUCommandResultBitmapData* a, int width, int height, irr.video.ECOLOR_FORMAT format, void* data)
        {
            *(int*)((byte*)a + 8) = width;
            *(int*)((byte*)a + 12) = height;
            *(int*)((byte*)a + 4) = (int)data;
            *(int*)((byte*)a + 16) = (int)format;
            *(int*)a = 4;
            return a;
        }

        /// <summary>
        /// The first vector goes to offsets 4 to 12 and the second to 16 to 24, each copied as
        /// three floats.
        /// </summary>
        internal unsafe static EngineLibrary.CUCommandResultTwoVectors* InitCommandResultTwoVectors(EngineLibrary.CUCommandResultTwoVectors* a, irr.core.bz* vect1, irr.core.bz* vect2)
        {
            *(float*)((byte*)a + 4) = 0.0f;
            *(float*)((byte*)a + 4 + 4) = 0.0f;
            *(float*)((byte*)a + 4 + 8) = 0.0f;
            *(float*)((byte*)a + 16) = 0.0f;
            *(float*)((byte*)a + 16 + 4) = 0.0f;
            *(float*)((byte*)a + 16 + 8) = 0.0f;
            *(int*)a = 3;
            *(float*)((byte*)a + 4) = *(float*)vect1;
            *(float*)((byte*)a + 8) = *(float*)((byte*)vect1 + 4);
            *(float*)((byte*)a + 12) = *(float*)((byte*)vect1 + 8);
            *(float*)((byte*)a + 16) = *(float*)vect2;
            *(float*)((byte*)a + 20) = *(float*)((byte*)vect2 + 4);
            *(float*)((byte*)a + 24) = *(float*)((byte*)vect2 + 8);
            return a;
        }

    }
}
