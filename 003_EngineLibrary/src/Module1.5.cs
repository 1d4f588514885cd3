/*
 * Static unsafe helpers that read and write native engine memory through raw pointers at fixed
 * byte offsets, with no state of their own. All data lives in the memory the caller passes in, and
 * most helpers return the pointer they were given so calls can be chained. The command-result
 * initializers write an int tag at offset 0 and then the payload fields. The math helpers treat
 * vectors as three floats at offsets 0, 4 and 8 and lines, rectangles and planes as runs of such
 * floats. The list, tree and camera-animator helpers either touch fixed fields directly or pass
 * the work on to other routines of this class.
 */
using System;
using System.Runtime.CompilerServices;


unsafe partial class Module1 {

	/// <summary>
	/// Result ends with tag 0 at offset 0, the byte at offset 16 cleared and the floats at offsets
	/// 4, 8 and 12 set to zero; the repeated float writes leave that same state.
	/// </summary>
	internal static EngineLibrary.CUCommandResultBoolAndVector* InitBoolAndVectorResult(EngineLibrary.CUCommandResultBoolAndVector* result) {
		*((int*)result) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;   
		*((byte*)((sbyte*)result + 16L)) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		
		return result;
	}

	/// <summary>
	/// Writes tag 6, stores success as the byte at offset 16 and copies the three floats of vect
	/// into offsets 4, 8 and 12. The zeroing done first is overwritten by the copy.
	/// </summary>
	internal static EngineLibrary.CUCommandResultBoolAndVector* InitBoolAndVectorResult(EngineLibrary.CUCommandResultBoolAndVector* result, bool success, irr.core.bz* vect) {
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		*((int*)result) = 6;
		*((bool*)((sbyte*)result + 16L)) = success;
		*((float*)((sbyte*)result + 4L)) = *((float*)vect);
		*((float*)((sbyte*)result + (4L + 4L))) = *((float*)((sbyte*)vect + 4L));
		*((float*)((sbyte*)result + (4L + 8L))) = *((float*)((sbyte*)vect + 8L));
		return result;
	}

	/// <summary>
	/// Ends with tag 0 at offset 0, a cleared byte at offset 16 and both three-float groups, at
	/// offsets 4 to 12 and 20 to 28, set to zero.
	/// </summary>
	internal static EngineLibrary.CUCommandResultBoolAndTwoVectors* InitBoolAndTwoVectorsResult(EngineLibrary.CUCommandResultBoolAndTwoVectors* result) {
		*((int*)result) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		*((float*)((sbyte*)result + 20L)) = 0;
		*((float*)((sbyte*)result + (20L + 4L))) = 0;
		*((float*)((sbyte*)result + (20L + 8L))) = 0;
		*((byte*)((sbyte*)result + 16L)) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		*((float*)((sbyte*)result + 20L)) = 0;
		*((float*)((sbyte*)result + (20L + 4L))) = 0;
		*((float*)((sbyte*)result + (20L + 8L))) = 0;
		return result;
	}
	
	
	/// <summary>
	/// Writes tag 7, the success byte at offset 16, v1 into offsets 4 to 12 and v2 into offsets 20
	/// to 28. The second vector starts at 20 because the bool sits at 16.
	/// </summary>
	internal static EngineLibrary.CUCommandResultBoolAndTwoVectors* InitBoolAndTwoVectorsResult(EngineLibrary.CUCommandResultBoolAndTwoVectors* result, bool success, irr.core.bz* v1, irr.core.bz* v2) {
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + (4L + 4L))) = 0;
		*((float*)((sbyte*)result + (4L + 8L))) = 0;
		*((float*)((sbyte*)result + 20L)) = 0;
		*((float*)((sbyte*)result + (20L + 4L))) = 0;
		*((float*)((sbyte*)result + (20L + 8L))) = 0;
		*((int*)result) = 7;
		*((bool*)((sbyte*)result + 16L)) = success;
		*((float*)((sbyte*)result + 4L)) = *((float*)v1);
		*((float*)((sbyte*)result + (4L + 4L))) = *((float*)((sbyte*)v1 + 4L));
		*((float*)((sbyte*)result + (4L + 8L))) = *((float*)((sbyte*)v1 + 8L));
		*((float*)((sbyte*)result + 20L)) = *((float*)v2);
		*((float*)((sbyte*)result + (20L + 4L))) = *((float*)((sbyte*)v2 + 4L));
		*((float*)((sbyte*)result + (20L + 8L))) = *((float*)((sbyte*)v2 + 8L));
		return result;
	}
	
	/// <summary>
	/// Sets tag 5 and zeroes the int at offset 8; no other bytes of result are touched.
	/// </summary>
	internal static EngineLibrary.CUCommandResultStrings* InitStringsResult(EngineLibrary.CUCommandResultStrings* result) {
		*((int*)((sbyte*)result + 8L)) = 0;
		*((int*)result) = 5;
		
		return result;
	}

	/// <summary>
	/// Stores -1 in the int at offset 24 of batch.
	/// </summary>
	internal static void ResetBatchPosition(EngineLibrary.CUnmanagedBatch* batch) {
		*((int*)((sbyte*)batch + 24L)) = -1;
	}

	/// <summary>
	/// Reads the int at offset 16 of batch with no check on the pointer.
	/// </summary>
	internal static int GetBatchCount(EngineLibrary.CUnmanagedBatch* batch) {
		return *((int*)((sbyte*)batch + 16L));
	}
	
	internal static void SetHelperOrtho(EngineLibrary.CHelperObject* helper, bool isOrtho) {
		*((bool*)((sbyte*)helper + 90L)) = isOrtho;
	}
	
	/// <summary>
	/// Writes type as an int at offset 12 and sets the byte at offset 10 to 1 on every call, even
	/// when type is unchanged.
	/// </summary>
	internal static void SetCameraType(EngineLibrary.CCameraWidget* widget, CAMERA_TYPE type) {
		*((int*)((sbyte*)widget + 12L)) = (int)type;
		*((byte*)((sbyte*)widget + 10L)) = 1;
	}
	
	/// <summary>
	/// Only the x and z components of nodePosition are tested against the box floats at offsets 0
	/// and 8 (low corner) and 12 and 20 (high corner); y is ignored. When the point falls outside
	/// on x or z, both corners are shifted by the full position. Example: corners (0,0,0) and
	/// (10,10,10) with position (12,5,5) give 12 &gt; 10, so the corners become (12,5,5) and
	/// (22,15,15) and the result is true. Position (5,50,5) returns false.
	/// </summary>
	internal static bool MoveBoundsIfOutside(EngineLibrary.CMyIrrlichtEventReceiver* receiver, irr.core.ca* bb, irr.core.bz* nodePosition) {
		if (*((float*)nodePosition) < *((float*)bb) || *((float*)nodePosition) > *((float*)((sbyte*)bb + 12L)) || *((float*)((sbyte*)nodePosition + 8L)) < *((float*)((sbyte*)bb + 8L)) || *((float*)((sbyte*)nodePosition + 8L)) > *((float*)((sbyte*)bb + 20L))) {
			*((float*)bb) += *((float*)nodePosition);
			*((float*)((sbyte*)bb + 4L)) += *((float*)((sbyte*)nodePosition + 4L));
			*((float*)((sbyte*)bb + 8L)) += *((float*)((sbyte*)nodePosition + 8L));
			*((float*)((sbyte*)bb + 12L)) += *((float*)nodePosition);
			*((float*)((sbyte*)bb + (12L + 4L))) += *((float*)((sbyte*)nodePosition + 4L));
			*((float*)((sbyte*)bb + (12L + 8L))) += *((float*)((sbyte*)nodePosition + 8L));
			return true;
		}
		return false;
	}
	
	/// <summary>
	/// The int at offset 12 of cmd is used as the address of at least three doubles, which are
	/// narrowed to float and stored in vector's x, y and z.
	/// </summary>
	internal static void ReadVector(EngineLibrary.CUnmanagedCommand* cmd, irr.core.bz* vector) {
		double* values = (double*)(*((int*)((sbyte*)cmd + 12L)));
		*((float*)vector) = (float)(*values);
		// Advances by one double, so the following two reads take the second and third values.
		values += 8 / 8;
		*((float*)((sbyte*)vector + 4L)) = (float)(*values);
		*((float*)((sbyte*)vector + 8L)) = (float)(*(values + 8 / 8));
		
	}
	
	/// <summary>
	/// Packs four ints from the array addressed by the int at offset 8 of cmd into the int at
	/// offset 624 of receiver. It needs a non-null array and a count of at least 4 in the int at
	/// offset 20; otherwise it returns 0 and leaves the field unchanged. Only the low 8 bits of
	/// each value survive. Example: 255, 128, 64, 32 give 0xFF804020.
	/// </summary>
	internal static int ReadColor(EngineLibrary.CMyIrrlichtEventReceiver* receiver, EngineLibrary.CUnmanagedCommand* cmd) {
		int* values = (int*)(*((int*)((sbyte*)cmd + 8L)));
		// The first value is shifted into bits 24 to 31, and the mask 16777215 keeps the lower 24
		// bits that are already there.
		if (values != null && *((int*)((sbyte*)cmd + 20L)) >= 4) {
			*((int*)((sbyte*)receiver + 624L)) = (*((int*)((sbyte*)receiver + 624L)) & 16777215) | (*values << 24);
			values += 4 / 4;
			*((int*)((sbyte*)receiver + 624L)) = *((int*)((sbyte*)receiver + 624L)) ^ ((*values << 16 ^ *((int*)((sbyte*)receiver + 624L))) & 16711680);
			values += 4 / 4;
			*((int*)((sbyte*)receiver + 624L)) = *((int*)((sbyte*)receiver + 624L)) ^ ((*values << 8 ^ *((int*)((sbyte*)receiver + 624L))) & 65280);
			*((int*)((sbyte*)receiver + 624L)) = *((int*)((sbyte*)receiver + 624L)) ^ (((int)(*(values + 4 / 4)) ^ *((int*)((sbyte*)receiver + 624L))) & 255);
			return 1;
		}
		return 0;
	}
	
	/// <summary>
	/// Negates all three components in place and returns the same pointer.
	/// </summary>
	internal static irr.core.bz* Negate(irr.core.bz* vector) {
		*((float*)vector) = *((float*)vector) * -1;
		*((float*)((sbyte*)vector + 4L)) = *((float*)((sbyte*)vector + 4L)) * -1;
		*((float*)((sbyte*)vector + 8L)) = *((float*)((sbyte*)vector + 8L)) * -1;
		return vector;
	}
	
	/// <summary>
	/// Divides both ints of point as unsigned values by *scale. A scale of 0 throws
	/// DivideByZeroException. Example: (10,7) divided by 2 gives (5,3). A negative component such
	/// as -2 is read as 4294967294, so it gives 2147483647.
	/// </summary>
	internal static irr.core.bf* DividePoint(irr.core.bf* point, irr.core.bf* result, uint* scale) {
		uint divisor = (uint)(*((int*)scale));
		*((int*)result) = (int)((uint)(*((int*)point)) / divisor);
		*((int*)((sbyte*)result + 4L)) = (int)((uint)(*((int*)((sbyte*)point + 4L))) / divisor);
		return result;
		
	
	}

	/// <summary>
	/// Reinterprets the int at offset 8 as uint, so a negative stored value becomes a large count.
	/// </summary>
	internal static uint GetVertexCount(irr.core.gh* vertices) {
		return (uint)(*((int*)((sbyte*)vertices + 8L)));
	}
	
	internal static uint GetAnimatorCount(irr.core.gg* list) {
		return (uint)(*((int*)((sbyte*)list + 8L)));
	}
	
	/// <summary>
	/// Copies the int at offset 0 of list into iterator.
	/// </summary>
	internal static irr.core.gg.ConstIterator* GetListBegin(irr.core.gg* list, irr.core.gg.ConstIterator* iterator) {
		*((int*)iterator) = *((int*)list);
		return iterator;
		
	}

	/// <summary>
	/// Sets the iterator to 0, so a walk started by GetListBegin reaches it once a node's next
	/// field at offset 0 is 0, as AssignList's loop also relies on.
	/// </summary>
	internal static irr.core.gg.ConstIterator* GetListEnd(irr.core.gg* list, irr.core.gg.ConstIterator* iterator) {
		*((int*)iterator) = 0;
		return iterator;
		
	}

	/// <summary>
	/// Copies the int at offset 4 of list into the iterator, unlike GetListBegin, which reads
	/// offset 0.
	/// </summary>
	internal static irr.core.gg.Iterator* GetListLast(irr.core.gg* list, irr.core.gg.Iterator* iterator) {
		*((int*)iterator) = *((int*)((sbyte*)list + 4L));
		return iterator;
		
	}
	
	/// <summary>
	/// Compares only the stored node addresses, so two iterators over different lists that hold the
	/// same address are equal.
	/// </summary>
	internal static bool IteratorsDiffer(irr.core.gg.ConstIterator* iterator, irr.core.gg.ConstIterator* other) {
		return *((int*)iterator) != *((int*)other);
	}
	
	/// <summary>
	/// Stores x and y at offsets 0 and 4 and x2 and y2 at offsets 8 and 12, without reordering
	/// them.
	/// </summary>
	internal static irr.core.gk* InitRect(irr.core.gk* rect, float x, float y, float x2, float y2) {
		*((float*)rect) = x;
		*((float*)((sbyte*)rect + 4L)) = y;
		*((float*)((sbyte*)rect + 8L)) = x2;
		*((float*)((sbyte*)rect + (8L + 4L))) = y2;
		return rect;
	}
	
	/// <summary>
	/// Copies start into offsets 0 to 8 and end into offsets 12 to 20.
	/// </summary>
	internal static irr.core.hl* InitLine(irr.core.hl* line, irr.core.bz* start, irr.core.bz* end) {
		*((float*)line) = *((float*)start);
		*((float*)((sbyte*)line + 4L)) = *((float*)((sbyte*)start + 4L));
		*((float*)((sbyte*)line + 8L)) = *((float*)((sbyte*)start + 8L));
		*((float*)((sbyte*)line + 12L)) = *((float*)end);
		*((float*)((sbyte*)line + (12L + 4L))) = *((float*)((sbyte*)end + 4L));
		*((float*)((sbyte*)line + (12L + 8L))) = *((float*)((sbyte*)end + 8L));
		return line;
	}
	
	internal static void AddVertex(irr.core.lf* buffer, SVertexData* element) {
		// Passes the int at offset 8 of buffer, reinterpreted as uint, as etm's third argument.
		etm(buffer, element, (uint)(*((int*)((sbyte*)buffer + 8L))));
	}
	
	internal static void AssignList(irr.core.gg* list, irr.core.gg* other) {
		// Without this guard, ckg would run on list when list is also the source, before the loop
		// reads that source's nodes.
		if (other != list) {
			ckg(list);
			// The walk starts from the address at offset 0 of other and follows each node's next
			// address at offset 0 until it reaches 0.
			irr.core.gg.SKListNode* node = (irr.core.gg.SKListNode*)(*((int*)other));
			if (node != null) {
				do {
					// Hands cij the address 8 bytes into each node, so the source nodes are read
					// but not changed here.
					cij(list, (irr.scene.ISceneNodeAnimator**)((sbyte*)node + 8L));
					node = (irr.core.gg.SKListNode*)(*((int*)node));
				}
				while (node != null);
			}
		}
	}
	
	/// <summary>
	/// etp writes its result into iterator, and the same pointer is returned for chaining.
	/// </summary>
	internal static std.pl* FindKey(std.dd* tree, std.pl* iterator, int* _Keyval) {
		etp(tree, iterator, _Keyval);
		return iterator;
		
	}

	internal static std.dl* CopyAllocator(std.dl* allocator) {
		return allocator;
	}

	internal static std.dg* GetNodeValue(std.de* iterator) {
		// The value is taken to lie 12 bytes past the address held in the iterator's first int.
		return (std.dg*)(*((int*)iterator) + 12);
	}
	
	/// <summary>
	/// Copies *_Val1 into the first int of pair and *_Val2 into the second int.
	/// </summary>
	internal static std.dg* InitPair(std.dg* pair, int* _Val1, int* _Val2) {
		*((int*)pair) = *_Val1;
		*((int*)((sbyte*)pair + 4L)) = *_Val2;
		return pair;
	}
	
	/// <summary>
	/// Copies eight floats, at offsets 0 to 28, from source to target.
	/// </summary>
	internal static SVertexData* CopyVertex(SVertexData* target, SVertexData* source) {
		*((float*)target) = *((float*)source);
		*((float*)((sbyte*)target + 4L)) = *((float*)((sbyte*)source + 4L));
		*((float*)((sbyte*)target + 8L)) = *((float*)((sbyte*)source + 8L));
		*((float*)((sbyte*)target + 12L)) = *((float*)((sbyte*)source + 12L));
		*((float*)((sbyte*)target + (12L + 4L))) = *((float*)((sbyte*)source + (12L + 4L)));
		*((float*)((sbyte*)target + (12L + 8L))) = *((float*)((sbyte*)source + (12L + 8L)));
		*((float*)((sbyte*)target + 24L)) = *((float*)((sbyte*)source + 24L));
		*((float*)((sbyte*)target + (24L + 4L))) = *((float*)((sbyte*)source + (24L + 4L)));
		return target;
	}

	internal static std.dg* GetIteratorValue(std.bt* iterator) {
		return (std.dg*)(*((int*)iterator) + 12);
	}

	internal static std.dt* InitValuePair(std.dt* pair, int* _Val1, int* _Val2) {
		*((int*)pair) = *_Val1;
		*((int*)((sbyte*)pair + 4L)) = *_Val2;
		return pair;
	}

	/// <summary>
	/// Reads *_Parg into a local and returns compare without writing to it.
	/// </summary>
	internal static std.dp* InitValueCompare(std.dp* compare, std.bu* _Parg, std.dl* _Al) {
		std.bu comparer = *_Parg;
		return compare;
	}
	
	internal static std.dp._Node* AllocateNodes(std.du* allocator, uint _Count) {
		// Passes _Count and 0 to eue and returns its result.
		return eue(_Count, 0);
	}

	internal static std.dv* InitNodeBase(std.dv* nodeBase, std.bu _Parg) {
		return nodeBase;
	}

	internal static std.de* InsertAt(std.dd* tree, std.de* result, std.bt _Where, std.dg* _Val) {
		// eup runs on tree and _Val before euf is called, and euf receives its result together
		// with _Where and result.
		euf(tree, result, _Where, eup((std.dq*)tree, _Val));
		return result;
		
	}
	
	internal static int* ForwardKey(int* _Arg) {
		return _Arg;
	}

	internal static std.du* InitNodeAllocator(std.du* allocator, std.dl* other) {
		return allocator;
	}

	/// <summary>
	/// A zero address marks an iterator that points at no node.
	/// </summary>
	internal static std.bt* InitTreeIterator(std.bt* iterator) {
		*((int*)iterator) = 0;
		return iterator;
	}
	
	internal static std.bt* IncrementTreeIterator(std.bt* iterator) {
		euj((std.df*)iterator);
		return iterator;
	}

	internal static uint GetTreeMaxSize(std.dd* tree) {
		// Returns the fixed 536870911 for any tree; GetAllocatorMaxSize gives the same value.
		return 536870911u;
	}

	internal static std.df* InitNodePointer(std.df* node) {
		*((int*)node) = 0;
		return node;
	}
	
	internal static std.de* IncrementIterator(std.de* iterator) {
		euj((std.df*)iterator);
		return iterator;
	}

	internal static uint GetAllocatorMaxSize(std.dl* allocator) {
		return 536870911u;
	}
	
	internal static std.dg* ForwardPair(std.dg* _Arg) {
		return _Arg;
	}

	internal static std.bidirectional_iterator_tag* GetIteratorCategory(std.bidirectional_iterator_tag* tag, std.de* iterator) {
		return tag;
	}

	internal static std.de* ForwardIterator(std.de* _Arg) {
		return _Arg;
	}

	internal static std.de* MoveIterator(std.de* _Arg) {
		return _Arg;
	}

	internal static bool* ForwardFlag(bool* _Arg) {
		return _Arg;
	}

	internal static std.de* DecrementIterator(std.de* iterator) {
		// Steps backward through dip, mirroring IncrementIterator's use of euj.
		dip((std.df*)iterator);
		return iterator;
	}
	
	/// <summary>
	/// A null _Pdest writes nothing. If the copy throws, the catch passes the destination to delete
	/// and rethrows, so the exception still reaches the caller.
	/// </summary>
	internal static void ConstructPair(std.dl* _Alval, std.dg* _Pdest, std.dg* _Src) {
		std.dg* memory = _Pdest;
		try {
			if (_Pdest != null) {
				*((int*)_Pdest) = *((int*)_Src);
				*((int*)((sbyte*)_Pdest + 4L)) = *((int*)((sbyte*)_Src + 4L));
			}
		}
		catch {
			delete((void*)memory, (void*)_Pdest);
			throw;
		}
	}

	internal static bool* MoveFlag(bool* _Arg) {
		return _Arg;
	}

	/// <summary>
	/// Same rule as ConstructPair: skips a null _Ptr, copies two ints, and deletes and rethrows on
	/// failure.
	/// </summary>
	internal static void ConstructValue(std.dl* allocator, std.dg* _Ptr, std.dg* _Val) {
		std.dg* memory = _Ptr;
		try {
			if (_Ptr != null) {
				*((int*)_Ptr) = *((int*)_Val);
				*((int*)((sbyte*)_Ptr + 4L)) = *((int*)((sbyte*)_Val + 4L));
			}
		}
		catch {
			delete((void*)memory, (void*)_Ptr);
			throw;
		}
	}
	
	internal static std.dg* CopyPair(std.dg* pair, std.dg* _Right) {
		*((int*)pair) = *((int*)_Right);
		*((int*)((sbyte*)pair + 4L)) = *((int*)((sbyte*)_Right + 4L));
		return pair;
	}
	
	internal static std.dt* InitNodeValuePair(std.dt* pair, int* _Val1, int* _Val2) {
		*((int*)pair) = *_Val1;
		*((int*)((sbyte*)pair + 4L)) = *_Val2;
		return pair;
	}
	
	internal static int* ForwardFirst(int* _Arg) {
		return _Arg;
	}

	internal static int* ForwardSecond(int* _Arg) {
		return _Arg;
	}

	internal static int* ForwardValue(int* _Arg) {
		return _Arg;
	}

	/// <summary>
	/// The unsigned subtraction wraps for codes below 65, so one comparison covers both bounds.
	/// Example: 65 gives 0, which is not above 25, so 97 is returned; 90 gives 122; 91 gives 26 and
	/// stays 91; 10 wraps to a huge value and stays 10.
	/// </summary>
	internal static uint ToLowerAscii(uint x) {
		return (uint)((x - 65u > 25u) ? x : (x + 32u));
	}
	
	internal static irr.core.cg* GetPathString(irr.io.SNamedPath* path) {
		// Returns the same address reinterpreted, so the path string must sit at offset 0 of path.
		return (irr.core.cg*)path;
	}
	
	internal static irr.io.SNamedPath* GetTextureName(irr.video.ITexture* texture) {
		// The name is taken to start 8 bytes into texture; the returned pointer points into
		// texture's own memory.
		return (irr.io.SNamedPath*)((sbyte*)texture + 8L);
	}
	
	internal static irr.core.bf* InitDimension(irr.core.bf* dimension) {
		*((int*)dimension) = 0;
		*((int*)((sbyte*)dimension + 4L)) = 0;
		return dimension;
	}
	
	internal static irr.core.gk* CopyRect(irr.core.gk* target, irr.core.gk* source) {
		*((float*)target) = *((float*)source);
		*((float*)((sbyte*)target + 4L)) = *((float*)((sbyte*)source + 4L));
		*((float*)((sbyte*)target + 8L)) = *((float*)((sbyte*)source + 8L));
		*((float*)((sbyte*)target + (8L + 4L))) = *((float*)((sbyte*)source + (8L + 4L)));
		return target;
	}
	
	/// <summary>
	/// Only the final writes count. Offsets 0 to 8 end as 0, offsets 12 to 20 end as (0,1,0) and
	/// offsets 24 and 28 end as 0.
	/// </summary>
	internal static SVertexData* InitVertex(SVertexData* vertex) {
		*((float*)((sbyte*)vertex + 12L)) = 0;
		*((float*)((sbyte*)vertex + (12L + 4L))) = 0;
		*((float*)((sbyte*)vertex + (12L + 8L))) = 0;
		*((float*)((sbyte*)vertex + 24L)) = 0;
		*((float*)((sbyte*)vertex + (24L + 4L))) = 0;
		*((float*)vertex) = 0;
		*((float*)((sbyte*)vertex + 4L)) = 0;
		*((float*)((sbyte*)vertex + 8L)) = 0;
		*((float*)((sbyte*)vertex + 12L)) = 0;
		*((float*)((sbyte*)vertex + (12L + 4L))) = 1;
		*((float*)((sbyte*)vertex + (12L + 8L))) = 0;
		*((float*)((sbyte*)vertex + 24L)) = 0;
		*((float*)((sbyte*)vertex + (24L + 4L))) = 0;      
		return vertex;
	}
	
	internal static irr.video.SColorf* InitColor(irr.video.SColorf* color, float r, float g, float b, float alpha) {
		*((float*)color) = r;
		*((float*)((sbyte*)color + 4L)) = g;
		*((float*)((sbyte*)color + 8L)) = b;
		*((float*)((sbyte*)color + 12L)) = alpha;
		return color;
	}
	
	internal static uint GetRectangleMaterialCount(irr.scene.RectangleBase* rectangle) {
		// Returns 2 for any rectangle without reading it.
		return 2u;
	}

	/// <summary>
	/// Writes the three floats of newpos at offsets 456, 460 and 464 of rectangle.
	/// </summary>
	internal static void SetRectanglePosition(irr.scene.RectangleBase* rectangle, irr.core.bz* newpos) {
		*((float*)((sbyte*)rectangle + 456L)) = *((float*)newpos);
		*((float*)((sbyte*)rectangle + (456L + 4L))) = *((float*)((sbyte*)newpos + 4L));
		*((float*)((sbyte*)rectangle + (456L + 8L))) = *((float*)((sbyte*)newpos + 8L));
	}
	
	internal static void SetRectangleRotation(irr.scene.RectangleBase* rectangle, irr.core.bz* newpos) {
		
	}

	internal static void SetRectangleScale(irr.scene.RectangleBase* rectangle, irr.core.bz* newpos) {
	
	}

	internal static void SetRectangleTarget(irr.scene.RectangleBase* rectangle, irr.core.bz* newpos) {
	
	}

	internal static void ResetRectangleGeometry(irr.scene.RectangleBase* rectangle) {
		// cvl gets the address 156 bytes in and cpt the address 132 bytes in. The next method uses
		// the same calls at 368 and 344.
		cvl((irr.core.fy*)((sbyte*)rectangle + 156L));
		cpt((irr.core.gb*)((sbyte*)rectangle + 132L));
		
	}
	
	internal static void ResetRectangleGeometryAndFlags(irr.scene.RectangleBase* rectangle) {
		cvl((irr.core.fy*)((sbyte*)rectangle + 368L));
		cpt((irr.core.gb*)((sbyte*)rectangle + 344L));
		*((byte*)((sbyte*)rectangle + 342L)) = (byte)(*((byte*)((sbyte*)rectangle + 342L)) & 127);
		*((byte*)((sbyte*)rectangle + 343L)) = (byte)(*((byte*)((sbyte*)rectangle + 343L)) & 251);
	}
	
	internal static bool IsEventReceiverEnabled(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator) {
		// Returns true for any animator without reading it.
		return true;
	}
	
	internal static irr.scene.ESCENE_NODE_ANIMATOR_TYPE GetAnimatorType(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator) {
		return irr.scene.ESCENE_NODE_ANIMATOR_TYPE.ESNAT_CAMERA_MAYA;
	}
	
	/// <summary>
	/// Narrows rt to float and stores it at offset 72; SetRotationY does the same at offset 76.
	/// </summary>
	internal static void SetRotationX(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, double rt) {
		*((float*)((sbyte*)animator + 72L)) = (float)rt;
		
	}

	internal static void SetRotationY(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, double rt) {
		*((float*)((sbyte*)animator + 76L)) = (float)rt;
	}
	
	internal static void SetZoom(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, double z) {         
	
	}
	
	internal static void SetIgnoreInput(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, bool ignore) {
		*((bool*)((sbyte*)animator + 12L)) = ignore;
	}
	
	/// <summary>
	/// chc runs on both vectors before the test. The dot product is summed in double and cast to
	/// float, and only a negative result counts, so perpendicular vectors (dot 0) give false.
	/// Example: (1,0,0) and (-1,0,0) give -1, so true.
	/// </summary>
	internal static bool AreOpposite(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, irr.core.bz* vect1, irr.core.bz* vect2) {
		chc(vect1);
		chc(vect2);
		if ((float)((double)(*((float*)((sbyte*)vect1 + 4L))) * (double)(*((float*)((sbyte*)vect2 + 4L))) + (double)(*((float*)vect1)) * (double)(*((float*)vect2)) + (double)(*((float*)((sbyte*)vect1 + 8L))) * (double)(*((float*)((sbyte*)vect2 + 8L)))) < 0) {
			return true;
		}
		return false;
	}
	
	/// <summary>
	/// Subtracts the int pair stored at offsets 260 and 264 of animator from pos, component by
	/// component.
	/// </summary>
	internal static irr.core.cj* GetMouseOffset(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, irr.core.cj* result, irr.core.cj* pos) {
		*((int*)result) = *((int*)pos) - *((int*)((sbyte*)animator + 260L));
		*((int*)((sbyte*)result + 4L)) = *((int*)((sbyte*)pos + 4L)) - *((int*)((sbyte*)animator + 260L + 4L));
		return result;
		
	}

	internal static bool IsKeyDown(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, int key) {
		// No bounds check is made on key, so it must index within the bytes that start at offset
		// 13.
		return *((byte*)((sbyte*)animator + key + 13L)) != 0;
	}
	
	/// <summary>
	/// The speed fields are zoom at offset 40, rotate at 44 and move at 48; the getters below read
	/// the same offsets.
	/// </summary>
	internal static void SetRotateSpeed(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, float rotateSpeed) {
		*((float*)((sbyte*)animator + 44L)) = rotateSpeed;
	}
	
	internal static void SetMoveSpeed(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, float moveSpeed) {
		*((float*)((sbyte*)animator + 48L)) = moveSpeed;
	}

	internal static void SetZoomSpeed(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, float zoomSpeed) {
		*((float*)((sbyte*)animator + 40L)) = zoomSpeed;
	}

	internal static float GetRotateSpeed(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator) {
		return *((float*)((sbyte*)animator + 44L));
	}

	internal static float GetMoveSpeed(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator) {
		return *((float*)((sbyte*)animator + 48L));
	}

	internal static float GetZoomSpeed(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator) {
		return *((float*)((sbyte*)animator + 40L));
	}
	
	internal static irr.scene.ISceneNodeAnimator* CreateClone(irr.scene.CSceneNodeAnimatorCameraMayaExt* animator, irr.scene.ISceneNode* node, irr.scene.ISceneManager* newManager) {
		// Allocates 288 bytes for the copy; a null allocation makes the method return null without
		// calling ewr.
		irr.scene.CSceneNodeAnimatorCameraMayaExt* memory = (irr.scene.CSceneNodeAnimatorCameraMayaExt*)@new(288u);
		irr.scene.CSceneNodeAnimatorCameraMayaExt* result;
		try {
			if (memory != null) {
				// ewr receives the int at offset 20 and the rotate, zoom and move speeds from
				// offsets 44, 40 and 48, followed by the constants 0, 0, 70 and 1.
				result = ewr(memory, *((int*)((sbyte*)animator + 20L)), *((float*)((sbyte*)animator + 44L)), *((float*)((sbyte*)animator + 40L)), *((float*)((sbyte*)animator + 48L)), 0f, 0f, 70f, 1);
			}
			else {
				result = null;
			}
		}
		catch {
			// If ewr throws, the raw allocation is freed and the exception is rethrown.
			delete((void*)memory);
			throw;
		}
		return (irr.scene.ISceneNodeAnimator*)result;
	}
	
	/// <summary>
	/// Copies four floats from source to target and returns target.
	/// </summary>
	[SpecialName]
	internal static irr.core.hn* AssignPlane(irr.core.hn* target, irr.core.hn* source) {
		*((float*)target) = *((float*)source);
		*((float*)((sbyte*)target + 4L)) = *((float*)((sbyte*)source + 4L));
		*((float*)((sbyte*)target + 8L)) = *((float*)((sbyte*)source + 8L));
		*((float*)((sbyte*)target + 12L)) = *((float*)((sbyte*)source + 12L));
		return target;
	}
	
	/// <summary>
	/// All three components are read into locals before any write, so result may be the same
	/// pointer as vector. Negate, by contrast, changes vector in place.
	/// </summary>
	internal static irr.core.bz* GetNegated(irr.core.bz* vector, irr.core.bz* result) {
		float y;
		float z;
		float x = -((float)(*((float*)vector)));
		y = -((float)(*((float*)((sbyte*)vector + 4L))));
		z = -((float)(*((float*)((sbyte*)vector + 8L))));
		*((float*)result) = x;
		*((float*)((sbyte*)result + 4L)) = y;
		*((float*)((sbyte*)result + 8L)) = z;
		return result;
	}

	internal static irr.core.bz* DivideBy(irr.core.bz* vector, float v) {
		// The reciprocal is computed once and then multiplied in. Example: v = 4 gives 0.25, so
		// (8,2,-4) becomes (2,0.5,-1). A v of 0 makes factor infinite.
		float factor = (float)(1 / v);
		*((float*)vector) = (float)((double)(*((float*)vector)) * (double)factor);
		*((float*)((sbyte*)vector + 4L)) = (float)((double)(*((float*)((sbyte*)vector + 4L))) * (double)factor);
		*((float*)((sbyte*)vector + 8L)) = (float)((double)(*((float*)((sbyte*)vector + 8L))) * (double)factor);
		return vector;
	}
	
	internal static irr.core.bz* CopyVector(irr.core.bz* vector, irr.core.bz* p) {
		*((float*)vector) = *((float*)p);
		*((float*)((sbyte*)vector + 4L)) = *((float*)((sbyte*)p + 4L));
		*((float*)((sbyte*)vector + 8L)) = *((float*)((sbyte*)p + 8L));
		return vector;
	}

	internal static irr.core.bz* SetLength(irr.core.bz* vector, float newlength) {
		// chc runs on vector first, then each component is multiplied by newlength in double and
		// stored back as float.
		chc(vector);
		*((float*)vector) = (float)((double)(*((float*)vector)) * (double)newlength);
		*((float*)((sbyte*)vector + 4L)) = (float)((double)(*((float*)((sbyte*)vector + 4L))) * (double)newlength);
		*((float*)((sbyte*)vector + 8L)) = (float)((double)newlength * (double)(*((float*)((sbyte*)vector + 8L))));
		return vector;
	}
	
	internal static void RotateXZBy(irr.core.bz* vector, double degrees, irr.core.bz* center) {
		// The angle is scaled by bhl before it goes to Math.Cos and Math.Sin.
		degrees = bhl * degrees;
		double cos = Math.Cos(degrees);
		double sin = Math.Sin(degrees);
		*((float*)vector) = (float)((double)(*((float*)vector)) - (double)(*((float*)center)));
		// x is shifted by center and stored first, but the shifted z goes into a local, because
		// rotatedZ needs both shifted values before x is overwritten. y is never touched. Example:
		// if the scaled angle gives cos 0 and sin 1, a shifted point (1,·,0) becomes (0,·,1)
		// before the center is added back.
		float z =  (float)((double)(*((float*)((sbyte*)vector + 8L))) - (double)(*((float*)((sbyte*)center + 8L))));
		float rotatedZ = (float)((double)z * cos + (double)(*((float*)vector)) * sin);
		*((float*)vector) = (float)((double)(*((float*)vector)) * cos - (double)z * sin);
		*((float*)((sbyte*)vector + 8L)) = rotatedZ;
		*((float*)vector) = (float)((double)(*((float*)center)) + (double)(*((float*)vector)));
		*((float*)((sbyte*)vector + 8L)) = (float)((double)(*((float*)((sbyte*)center + 8L))) + (double)(*((float*)((sbyte*)vector + 8L))));
	}
	
	/// <summary>
	/// result starts at zero, and a zero-length vector returns it unchanged.
	/// </summary>
	internal static irr.core.bz* GetSphericalCoordinateAngles(irr.core.bz* vector, irr.core.bz* result) {
		*((float*)result) = 0;
		*((float*)((sbyte*)result + 4L)) = 0;
		*((float*)((sbyte*)result + 8L)) = 0;
		double y = (double)(*((float*)((sbyte*)vector + 4L)));
		double x = (double)(*((float*)vector));
		double z = (double)(*((float*)((sbyte*)vector + 8L)));
		double lengthSquared = x * x + y * y + z * z;
		if (lengthSquared != 0) {
			// With x not 0, the y slot gets atan2(z, x) scaled by bhj. With x equal to 0, it is
			// 180 when z < 0 and stays 0 otherwise.
			if (*((float*)vector) != 0) {
				*((float*)((sbyte*)result + 4L)) = (float)(Math.Atan2((double)(*((float*)((sbyte*)vector + 8L))), (double)(*((float*)vector))) * bhj);
			}
			else if (*((float*)((sbyte*)vector + 8L)) < 0) {
				*((float*)((sbyte*)result + 4L)) = 180;
			}
			*((float*)result) = (float)(Math.Acos(1 / Math.Sqrt(lengthSquared) * (double)(*((float*)((sbyte*)vector + 4L)))) * bhj);
		}
		return result;
	}

	/// <summary>
	/// Handles the axis cases first. y equal to 0 gives 180 for negative x and 0 otherwise; x equal
	/// to 0 gives 90 for negative y and 270 otherwise.
	/// </summary>
	internal static double GetAngle(irr.core.ga* vector) {
		if (*((float*)((sbyte*)vector + 4L)) == 0) {
			int result;
			if (*((float*)vector) < 0) {
				result = 180;
			}
			else {
				result = 0;
			}
			return (double)(result);
		}
		if (*((float*)vector) == 0) {
			int result2;
			if (*((float*)((sbyte*)vector + 4L)) < 0) {
				result2 = 90;
			}
			else {
				result2 = 270;
			}
			return (double)(result2);
		}
		double y = (double)(*((float*)((sbyte*)vector + 4L)));
		double x = (double)(*((float*)vector));
		// Here angle is the cosine of the vector with the y axis. The next line turns it into an
		// angle via atan(sine/cosine), scaled by bhj. Example: (1,1) gives 0.7071, atan(1) is
		// scaled by bhj, and since x > 0 and y > 0, 270 is added.
		double angle = y / Math.Sqrt(x * x + y * y);
		angle = Math.Atan(Math.Sqrt(1 - angle * angle) / angle) * bhj;
		if (*((float*)vector) > 0 && *((float*)((sbyte*)vector + 4L)) > 0) {
			return angle + 270;
		}
		if (*((float*)vector) > 0 && *((float*)((sbyte*)vector + 4L)) < 0) {
			return angle + 90;
		}
		if (*((float*)vector) < 0 && *((float*)((sbyte*)vector + 4L)) < 0) {
			return 90 - angle;
		}
		if (*((float*)vector) < 0 && *((float*)((sbyte*)vector + 4L)) > 0) {
			return 270 - angle;
		}
		// With x and y both nonzero, one of the four sign branches always matches, so this line is
		// reached only when a comparison fails, as with NaN components.
		return angle;
	}

	internal static bool PointsDiffer(irr.core.cj* point, irr.core.cj* other) {
		// Returns the negation of eye's result for the two points.
		return !eye(point, other);
	}
	
	/// <summary>
	/// Copies *width and *height as raw ints into the two fields.
	/// </summary>
	internal static irr.core.bf* InitDimension(irr.core.bf* dimension, uint* width, uint* height) {
		*((int*)dimension) = *((int*)width);
		*((int*)((sbyte*)dimension + 4L)) = *((int*)height);
		return dimension;  
	
	}
	
	internal static float GetDistanceTo(irr.core.hn* plane, irr.core.bz* point) {
		// Dot product of point with the plane's first three floats, plus the float at offset 12.
		// Example: plane (0,1,0,-5) and point (3,8,2) give 8 - 5 = 3.
		return (float)((double)(float)((double)(*((float*)((sbyte*)point + 4L))) * (double)(*((float*)((sbyte*)plane + 4L))) + (double)(*((float*)point)) * (double)(*((float*)plane)) + (double)(*((float*)((sbyte*)point + 8L))) * (double)(*((float*)((sbyte*)plane + 8L)))) + (double)(*((float*)((sbyte*)plane + 12L))));
	}
	
	/// <summary>
	/// Stores the start point at offsets 0 to 8 and the end point at 12 to 20, the same layout
	/// InitLine and SetLine use with vectors.
	/// </summary>
	internal static irr.core.hl* InitLine(irr.core.hl* line, float xa, float ya, float za, float xb, float yb, float zb) {
		*((float*)line) = xa;
		*((float*)((sbyte*)line + 4L)) = ya;
		*((float*)((sbyte*)line + 8L)) = za;
		*((float*)((sbyte*)line + 12L)) = xb;
		*((float*)((sbyte*)line + (12L + 4L))) = yb;
		*((float*)((sbyte*)line + (12L + 8L))) = zb;
		return line;
	}
	
	/// <summary>
	/// Same copy as the vector form of InitLine, but returns nothing.
	/// </summary>
	internal static void SetLine(irr.core.hl* line, irr.core.bz* nstart, irr.core.bz* nend) {
		*((float*)line) = *((float*)nstart);
		*((float*)((sbyte*)line + 4L)) = *((float*)((sbyte*)nstart + 4L));
		*((float*)((sbyte*)line + 8L)) = *((float*)((sbyte*)nstart + 8L));
		*((float*)((sbyte*)line + 12L)) = *((float*)nend);
		*((float*)((sbyte*)line + (12L + 4L))) = *((float*)((sbyte*)nend + 4L));
		*((float*)((sbyte*)line + (12L + 8L))) = *((float*)((sbyte*)nend + 8L));
	}
}
