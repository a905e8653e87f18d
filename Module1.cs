/*
 * Lets native callers use a managed MatrixOperations.TestClass, and holds the runtime support that
 * loads and unloads the mixed module. A MatrixWrapper points to a one-pointer MatrixWrapperPrivate
 * whose slot stores a GCHandle. Each wrapper method reads that handle, casts its target and hands
 * raw double buffers to the TestClass method of nearly the same name. Helpers for GCHandle slots,
 * character buffers and size-based allocation support that pattern. Initialize keeps an error
 * message in a GCHandle and raises the count in mq, which OnDomainUnload or Cleanup later lowers;
 * the lock helpers count references to one shared monitor object that the exit-list setup methods
 * acquire.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

internal partial class Module1
{
	/// <summary>
	/// Stays zero until the first OnDomainUnload that passes the armed check swaps it to 1 with
	/// Interlocked.Exchange. After that the unload body is skipped until ResetUninitializeEntered
	/// sets it back to 0.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static int uninitializeEntered;

	/// <summary>
	/// Each of the four b.Progress fields has its own Reset method, which puts only that field back
	/// to NotStarted.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static b.Progress firstProgress;

	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static b.Progress secondProgress;

	/// <summary>
	/// OnDomainUnload does nothing while this is zero, so clearing it through
	/// ResetUnloadHandlerArmed disables the unload body.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static int unloadHandlerArmed;

	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static bool moduleReady;

	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static b.Progress thirdProgress;

	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static b.Progress fourthProgress;

	/// <summary>
	/// _initatexit_app_domain sets this to the same encoded value as the begin pointer, so begin
	/// and end start out equal.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static unsafe delegate*<void>* __onexitend_app_domain;

	/// <summary>
	/// Raw value of a GCHandle for the lock object, or null when none is recorded. GetLockHandle
	/// rebuilds the handle from it, and ResetLock clears it.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static unsafe void* lockHandle;

	/// <summary>
	/// Number of AcquireLock calls not yet matched by ReleaseLock. AddLockRef restarts it at 0
	/// whenever HasLock reports no lock object.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static int lockRefCount;

	/// <summary>
	/// Capacity of the app-domain exit list in entries: 32 slots of 8-byte function pointers fill
	/// the 256-byte block on a 64-bit process.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static ulong __exit_list_size_app_domain;

	/// <summary>
	/// Start of the app-domain exit list, stored in the form that EncodePointer returns. It has to
	/// go through DecodePointer before it is dereferenced.
	/// </summary>
	[global::System.Runtime.CompilerServices.FixedAddressValueType]
	internal static unsafe delegate*<void>* __onexitbegin_app_domain;

	/// <summary>
	/// Windows call that reverses EncodePointer and turns a stored encoded value back into the
	/// usable pointer.
	/// </summary>
	[DllImport("KERNEL32.dll", EntryPoint = "DecodePointer")]
	[global::System.Security.SecurityCritical]
	[global::System.Runtime.ConstrainedExecution.ReliabilityContract(global::System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, global::System.Runtime.ConstrainedExecution.Cer.Success)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	public static extern unsafe void* DecodePointer(void* _Ptr);

	/// <summary>
	/// Windows call that turns a pointer into an encoded value for storage. Both exit-list setup
	/// methods store their block in this form.
	/// </summary>
	[DllImport("KERNEL32.dll", EntryPoint = "EncodePointer")]
	[global::System.Runtime.ConstrainedExecution.ReliabilityContract(global::System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, global::System.Runtime.ConstrainedExecution.Cer.Success)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	[global::System.Security.SecurityCritical]
	public static extern unsafe void* EncodePointer(void* _Ptr);

	/// <summary>
	/// Unmanaged allocator behind AllocateBuffer; FreeBuffer releases through the one-argument
	/// Free.
	/// </summary>
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void* Allocate(ulong _Bytes);

	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void Free(void* _Ptr);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe int WideCharToMultiByte(uint CodePage, uint dwFlags, char* lpWideCharStr, int cchWideChar, sbyte* lpMultiByteStr, int cbMultiByte, sbyte* lpDefaultChar, int* lpUsedDefaultChar);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void wx(sbyte* _Ptr);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static void _invalid_parameter_noinfo_noreturn();

	/// <summary>
	/// Unmanaged allocation used by AllocateChars and AllocateBytes for requests of 1 to 4095
	/// bytes, and by AllocateLarge for any size.
	/// </summary>
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void* @new(ulong __unknown_parameter0);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void _CxxThrowException(void* pExceptionObject, _s__ThrowInfo* pThrowInfo);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void __ExceptionPtrCopy(void* pDest, void* pSource);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void __ExceptionPtrDestroy(void* pDest);

	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void Free(void* _Ptr, ulong _Count);

	/// <summary>
	/// Sized release. DestroyWrapper and DeletePrivate pass 8, the size of the single pointer slot
	/// that ConstructPrivate fills.
	/// </summary>
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void delete(void* _Ptr, ulong _Bytes);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void __std_exception_destroy(__std_exception_data* _Data);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void __std_exception_copy(__std_exception_data* _From, __std_exception_data* _To);

	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void* _getFiberPtrId();

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static void _cexit();

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static void Sleep(uint dwMilliseconds);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static void abort();

	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged | global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static void __security_init_cookie();

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe int __FrameUnwindFilter(_EXCEPTION_POINTERS* exception_pointers);

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void** __current_exception_context();

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static void terminate();

	[global::System.Runtime.InteropServices.DllImport("", SetLastError = true, CallingConvention = global::System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
	[global::System.Security.SuppressUnmanagedCodeSecurity]
	extern internal static unsafe void** __current_exception();

	/// <summary>
	/// Placement form: it allocates nothing and returns the caller's storage at _Where, so a
	/// constructor can run in place.
	/// </summary>
	internal static unsafe void* @new(ulong _Size, void* _Where)
	{
		return _Where;
	}

	internal static long GetMaxSize()
	{
		return long.MaxValue;
	}

	internal static unsafe void DestroyExceptionPtr(std.exception_ptr* _This)
	{
		__ExceptionPtrDestroy((void*)_This);
	}

	/// <summary>
	/// Copies _Rhs into _This through the runtime helper, then returns _This so assignments can
	/// chain.
	/// </summary>
	[global::System.Runtime.CompilerServices.SpecialName]
	internal static unsafe std.exception_ptr* CopyExceptionPtr(std.exception_ptr* _This, std.exception_ptr* _Rhs)
	{
		__ExceptionPtrCopy((void*)_This, (void*)_Rhs);
		return _This;
	}

	internal static unsafe void* AllocateLarge(ulong _Bytes)
	{
		return @new(_Bytes);
	}

	internal static unsafe void InitContainer(std._Container_base0* _This)
	{
	}

	internal static unsafe void InitContainer(std._Container_base0* _This, std._Container_base0* _Right)
	{
	}

	internal static unsafe void InitContainer(std._Container_base0* _This, std._Fake_allocator* _Al)
	{
	}

	/// <summary>
	/// Copies the first 8 bytes of _Right over _This as one long and leaves everything past that
	/// word untouched.
	/// </summary>
	internal static unsafe std._Iterator_base12* AssignIterator(std._Iterator_base12* _This, std._Iterator_base12* _Right)
	{
		*(long*)_This = *(long*)_Right;
		return _This;
	}

	/// <summary>
	/// Gives a new private block a GCHandle whose target is null. The handle stays allocated and
	/// later calls change only its target, so GetHandleTarget already works on the slot before any
	/// TestClass is attached.
	/// </summary>
	internal static unsafe MatrixWrapperPrivate* ConstructPrivate(MatrixWrapperPrivate* _This)
	{
		global::System.IntPtr k = (global::System.IntPtr)global::System.Runtime.InteropServices.GCHandle.Alloc((object)null);
		*(void**)_This = k.ToPointer();
		return _This;
	}

	/// <summary>
	/// Dereferences the wrapper's first field to reach the private block, whose slot holds the
	/// GCHandle. The int from getVersion is reinterpreted as uint, so -1 becomes 4294967295.
	/// </summary>
	internal static unsafe uint GetVersion(MatrixWrapper* _This)
	{
		return (uint)GetHandleTarget(*(cf**)_This).getVersion();
	}

	/// <summary>
	/// The buffers pass through unchanged, so their sizes must fit what the target does with rows
	/// and cols. The result is always true: a failure arrives as an exception from the target, and
	/// a null target gives a NullReferenceException rather than false.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool MatrixTest(MatrixWrapper* _This, double* arr, int rows, int cols, double* result)
	{
		GetHandleTarget(*(cf**)_This).MatrixTest(arr, rows, cols, result);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool Meas2Mueller(MatrixWrapper* _This, double* REF, double* DUT, int rows, int cols, double* result, double* MuellerRef)
	{
		GetHandleTarget(*(cf**)_This).Meas2Mueller(REF, DUT, rows, cols, result, MuellerRef);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool Mueller2PDL(MatrixWrapper* _This, double* mMueller, double* PDL, double* ML, double* Jones, double* MuellerJones, byte S3sign)
	{
		GetHandleTarget(*(cf**)_This).Mueller2PDL(mMueller, PDL, ML, Jones, MuellerJones, S3sign);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool PDL0korrMeasureEval(MatrixWrapper* _This, double* pSout0, int npos, int nmat, double* pPDLDkopp, double* pDEPkopp)
	{
		GetHandleTarget(*(cf**)_This).PDL0korr_measure_eval(pSout0, npos, nmat, pPDLDkopp, pDEPkopp);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool DgdEval(MatrixWrapper* _This, double* MuellerArr, int nmat, double FreqSpan, int S3sign, double* DGD, double* PSP, double* PMD_Vector, double* higher_order_PMD)
	{
		// Like every other forwarder here, it returns true whenever the call returns, and hands on
		// each pointer, null included, without checking it.
		GetHandleTarget(*(cf**)_This).DGD_eval(MuellerArr, nmat, FreqSpan, S3sign, DGD, PSP, PMD_Vector, higher_order_PMD);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool CorrSoutByMMinvFreq(MatrixWrapper* _This, double* pMMinv, double* pMMinvfreq, int nfreq, double* pSout, int nsops)
	{
		GetHandleTarget(*(cf**)_This).CorrSoutByMMinvFreq(pMMinv, pMMinvfreq, nfreq, pSout, nsops);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool MatInvert(MatrixWrapper* _This, double* pMM, double* pMMinv)
	{
		GetHandleTarget(*(cf**)_This).MatInvert(pMM, pMMinv);
		return true;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool GetRandomization(MatrixWrapper* _This, double* pSout0, int npos, int nmat, double* randomization)
	{
		GetHandleTarget(*(cf**)_This).getRandomization(pSout0, npos, nmat, randomization);
		return true;
	}

	/// <summary>
	/// Tears down through the pointer stored in the wrapper: sd runs on the private block, then the
	/// block's 8 bytes go back through the sized delete. A null private pointer makes this a no-op.
	/// </summary>
	internal static unsafe void DestroyWrapper(MatrixWrapper* _This)
	{
		MatrixWrapperPrivate* s1 = *(MatrixWrapperPrivate**)_This;
		if (s1 != null)
		{
			sd((msclr.br*)s1);
			delete((void*)s1, 8ul);
		}
	}

	/// <summary>
	/// Bit 0 of __flags decides whether storage is freed after sd: flags 1 frees the 8 bytes, flags
	/// 0 leaves the memory to the caller. The pointer is returned either way, even though after
	/// freeing it no longer refers to live memory.
	/// </summary>
	internal static unsafe void* DeletePrivate(MatrixWrapperPrivate* _This, uint __flags)
	{
		sd((msclr.br*)_This);
		if ((__flags & 1U) != 0)
		{
			delete((void*)_This, 8ul);
		}
		return (void*)_This;
	}

	internal static unsafe void DestroyPrivate(MatrixWrapperPrivate* _This)
	{
		sd((msclr.br*)_This);
	}

	internal static unsafe global::MatrixOperations.TestClass GetTarget(msclr.br* _This)
	{
		return GetHandleTarget((cf*)_This);
	}

	internal static unsafe msclr.br* AssignTarget(msclr.br* _This, global::MatrixOperations.TestClass _right)
	{
		ReplaceTarget(_This, _right);
		return _This;
	}

	/// <summary>
	/// Allocates a new GCHandle targeting _ptr, which may be null, and writes it over the slot. Any
	/// handle already in the slot is not freed here.
	/// </summary>
	internal static unsafe msclr.br* ConstructAutoPtr(msclr.br* _This, global::MatrixOperations.TestClass _ptr)
	{
		global::System.IntPtr k = (global::System.IntPtr)global::System.Runtime.InteropServices.GCHandle.Alloc((object)_ptr);
		*(void**)_This = k.ToPointer();
		return _This;
	}

	/// <summary>
	/// Returns the buffer and nulls the slot, which hands ownership to the caller so FreeBuffer on
	/// this holder no longer reaches that memory.
	/// </summary>
	internal static unsafe sbyte* DetachBuffer(msclr.interop.details.bs* _This)
	{
		sbyte* s = *(sbyte**)_This;
		*(sbyte**)_This = null;
		return s;
	}

	internal static unsafe sbyte* GetBuffer(msclr.interop.details.bs* _This)
	{
		return *(sbyte**)_This;
	}

	/// <summary>
	/// Passes the stored pointer to Free without clearing it, so the holder must not be freed twice
	/// or read afterwards.
	/// </summary>
	internal static unsafe void FreeBuffer(msclr.interop.details.bs* _This)
	{
		Free(*(void**)_This);
	}

	internal static unsafe msclr.interop.details.bs* AllocateBuffer(msclr.interop.details.bs* _This, ulong _size)
	{
		*(void**)_This = Allocate(_size);
		return _This;
	}

	internal static unsafe void Destroy(std.ca* _This)
	{
	}

	internal static unsafe void Destroy(std.ce* _This)
	{
	}

	/// <summary>
	/// Reads the pointer-sized slot as a GCHandle and returns its target; a null target comes back
	/// as null. The IntPtr-to-GCHandle conversion throws InvalidOperationException on the zero
	/// value that FreeHandle leaves behind. The cast throws InvalidCastException if the target is
	/// of another type.
	/// </summary>
	[global::System.Security.SecuritySafeCritical]
	internal static unsafe global::MatrixOperations.TestClass GetHandleTarget(cf* This)
	{
		global::System.IntPtr k = new global::System.IntPtr(*(void**)This);
		global::System.Runtime.InteropServices.GCHandle handle = (global::System.Runtime.InteropServices.GCHandle)k;
		return (global::MatrixOperations.TestClass)handle.Target;
	}

	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static unsafe void FreeHandle(cf* This)
	{
		global::System.IntPtr k = new global::System.IntPtr(*(void**)This);
		global::System.Runtime.InteropServices.GCHandle handle = (global::System.Runtime.InteropServices.GCHandle)k;
		handle.Free();
		*(long*)This = 0L;
	}

	internal static unsafe cf* AllocHandle(cf* This, global::MatrixOperations.TestClass t)
	{
		global::System.IntPtr k = (global::System.IntPtr)global::System.Runtime.InteropServices.GCHandle.Alloc((object)t);
		*(void**)This = k.ToPointer();
		return This;
	}

	/// <summary>
	/// True only when the handle's target is non-null. An allocated handle with a null target, as
	/// ConstructPrivate creates, reports false.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static unsafe bool HasTarget(msclr.br* This)
	{
		return GetHandleTarget((cf*)This) != null;
	}

	internal static unsafe msclr.br* ResetTarget(msclr.br* _This, global::MatrixOperations.TestClass _right)
	{
		ReplaceTarget(_This, _right);
		return _This;
	}

	/// <summary>
	/// Reinterprets the pointer as the char allocator type; nothing is converted or copied.
	/// </summary>
	internal static unsafe std.ch* ToCharAllocator(std.an* _This)
	{
		return (std.ch*)_This;
	}

	internal static unsafe void Destroy(std.ce._Bxty* _This)
	{
	}

	/// <summary>
	/// Compares by reference first, so assigning the object already held is a no-op and does not
	/// dispose it. Otherwise a current target that implements IDisposable is disposed before
	/// SetHandleTarget retargets the existing handle. Passing null disposes the old target and
	/// leaves the handle empty.
	/// </summary>
	internal static unsafe void ReplaceTarget(msclr.br* This, global::MatrixOperations.TestClass _new_ptr)
	{
		if ((object)GetHandleTarget((cf*)This) != (object)_new_ptr)
		{
			if (GetHandleTarget((cf*)This) != null)
			{
				global::System.IDisposable iDisposable = GetHandleTarget((cf*)This) as global::System.IDisposable;
				if (iDisposable != null)
				{
					iDisposable.Dispose();
				}
			}
			SetHandleTarget((cf*)This, _new_ptr);
		}
	}

	/// <summary>
	/// Returns a pointer to the larger value and prefers _Left on ties: for 5 and 5 it returns
	/// _Left, for 3 and 7 it returns _Right.
	/// </summary>
	internal static unsafe ulong* MaxOf(ulong* _Left, ulong* _Right)
	{
		if (*_Left >= *_Right)
		{
			return _Left;
		}
		return _Right;
	}

	internal static unsafe std.ch* ToCharAllocator(std.ca* _This)
	{
		return (std.ch*)_This;
	}

	internal static unsafe void CopyAllocator(std.an* _This, std.an* _Right)
	{
	}

	internal static unsafe void AssignChar(sbyte* _Left, sbyte* _Right)
	{
		*_Left = *_Right;
	}

	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static unsafe cf* SetHandleTarget(cf* This, global::MatrixOperations.TestClass t)
	{
		global::System.IntPtr k = new global::System.IntPtr(*(void**)This);
		global::System.Runtime.InteropServices.GCHandle handle = (global::System.Runtime.InteropServices.GCHandle)k;
		handle.Target = (object)t;
		return This;
	}

	internal static unsafe std.ch* ForwardAllocator(std.ch* _Arg)
	{
		return _Arg;
	}

	internal static unsafe void Destroy(sbyte** _Obj)
	{
	}

	internal static unsafe void ConstructPointer(sbyte** _Obj, sbyte** _Right)
	{
		*(long*)_Obj = *(long*)_Right;
	}

	internal static unsafe sbyte* Unfancy(sbyte* _Ptr)
	{
		return _Ptr;
	}

	internal static unsafe std.ce* ForwardString(std.ce* _Val)
	{
		return _Val;
	}

	/// <summary>
	/// Returns the same pointer; no string is moved or copied.
	/// </summary>
	internal static unsafe std.ce* MoveString(std.ce* _Val)
	{
		return _Val;
	}

	/// <summary>
	/// 2^63 - 1, the same value as long.MaxValue, is the cap for string length.
	/// </summary>
	internal static unsafe ulong MaxStringSize(std.an* _This)
	{
		return 9223372036854775807ul;
	}

	internal static unsafe sbyte* AllocateChars(std.ch* _This, ulong _Count)
	{
		void* t;
		if (_Count >= 4096ul)
		{
			t = uq(_Count);
		}
		else if (_Count != 0ul)
		{
			t = @new(_Count);
		}
		else
		{
			t = null;
		}
		return (sbyte*)t;
	}

	internal static unsafe std.ch* GetAllocator(std.ch* _This)
	{
		return _This;
	}

	internal static unsafe std.ch* ToCharAllocatorForCopy(std.an* _This)
	{
		return (std.ch*)_This;
	}

	/// <summary>
	/// Zeroes the first 8 bytes of the union and leaves any bytes beyond them unchanged.
	/// </summary>
	internal static unsafe std.ce._Bxty* ClearBuffer(std.ce._Bxty* _This)
	{
		*(long*)_This = 0L;
		return _This;
	}

	internal static unsafe ulong MaxAllocatorSize(std.ch* _Al)
	{
		return ulong.MaxValue;
	}

	internal static unsafe std.ch* ToCharAllocatorForCopy(std.ca* _This)
	{
		return (std.ch*)_This;
	}

	internal static unsafe std.ch* MoveAllocator(std.ch* _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Copies the 8-byte pointer value from _Right into _Obj as a long.
	/// </summary>
	internal static unsafe void CopyPointer(sbyte** _Obj, sbyte** _Right)
	{
		*(long*)_Obj = *(long*)_Right;
	}

	internal static unsafe sbyte** ForwardPointer(sbyte** _Val)
	{
		return _Val;
	}

	internal static unsafe void* ToVoidPointer(sbyte** _It)
	{
		return (void*)_It;
	}

	internal static unsafe sbyte** MovePointer(sbyte** _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Returns a pointer to the smaller value and also prefers _Left on ties: 3 and 7 give _Left, 7
	/// and 3 give _Right, 4 and 4 give _Left.
	/// </summary>
	internal static unsafe ulong* MinOf(ulong* _Left, ulong* _Right)
	{
		if (*_Right >= *_Left)
		{
			return _Left;
		}
		return _Right;
	}

	internal static unsafe void* AllocateBytes(ulong _Bytes)
	{
		if (_Bytes >= 4096ul)
		{
			return uq(_Bytes);
		}
		if (_Bytes != 0ul)
		{
			return @new(_Bytes);
		}
		return null;
	}

	/// <summary>
	/// The byte count equals the element count, which holds only for one-byte elements such as the
	/// sbyte chars here.
	/// </summary>
	internal static ulong GetByteCount(ulong _Count)
	{
		return _Count;
	}

	internal static unsafe sbyte** UnfancyPointer(sbyte** _Arg)
	{
		return _Arg;
	}

	/// <summary>
	/// Placement overload tagged with a placement type. Like the two-argument form, it returns
	/// _Where without allocating.
	/// </summary>
	internal static unsafe void* @new(ulong __unknown_parameter0, void* _Where, e.__clr_placement_new_t __unknown_parameter2)
	{
		return _Where;
	}

	/// <summary>
	/// Used when cleanup after a load failure fails too. The thrown exception carries both the
	/// first failure and the cleanup failure, which may be null.
	/// </summary>
	internal static void ThrowNestedLoadException(global::System.Exception innerException, global::System.Exception nestedException)
	{
		throw new b.ModuleLoadExceptionHandlerException("A nested exception occurred after the primary exception that caused the C++ module to fail to load.\n", innerException, nestedException);
	}

	internal static void ThrowLoadException(string errorMessage)
	{
		throw new b.ModuleLoadException(errorMessage);
	}

	internal static void ThrowLoadException(string errorMessage, global::System.Exception innerException)
	{
		throw new b.ModuleLoadException(errorMessage, innerException);
	}

	internal static void AddUnloadHandler(global::System.EventHandler handler)
	{
		b.ModuleUninitializer._ModuleUninitializer.AddHandler(handler);
	}

	/// <summary>
	/// Only reason values 0 and 1 give false; every other value, such as 2 or 3, gives true.
	/// </summary>
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool __scrt_is_safe_for_managed_code()
	{
		uint reason = __scrt_native_dllmain_reason;
		switch (reason)
		{
		case 0:
		case 1:
			return false;
		}
		return true;
	}

	/// <summary>
	/// Keeps a boxed int alive and returns 0; the cookie is not read.
	/// </summary>
	[global::System.Security.SecuritySafeCritical]
	internal static unsafe int KeepAliveCallback(void* cookie)
	{
		global::System.GC.KeepAlive((object)int.MaxValue);
		return 0;
	}

	/// <summary>
	/// &amp;&amp; binds tighter than ||, so this reads as (uy() &amp;&amp; !mp) || (uz() &amp;&amp;
	/// !mv &amp;&amp; state is uninitialized). When uy() is true and mp is false, the second group
	/// is not evaluated and uz() is never called.
	/// </summary>
	[global::System.Security.SecuritySafeCritical]
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool NeedsInitialization()
	{
		if (uy() && !mp || uz() && !mv && __scrt_current_native_startup_state == __scrt_native_startup_state.uninitialized)
		{
			return true;
		}
		return false;
	}

	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool GetInitializedFlag()
	{
		return mn;
	}

	internal static void ResetUnloadHandlerArmed()
	{
		unloadHandlerArmed = 0;
	}

	internal static void ResetUninitializeEntered()
	{
		uninitializeEntered = 0;
	}

	internal static void ResetModuleReady()
	{
		moduleReady = false;
	}

	internal static void ResetThirdProgress()
	{
		thirdProgress = b.Progress.NotStarted;
	}

	internal static void ResetFirstProgress()
	{
		firstProgress = b.Progress.NotStarted;
	}

	internal static void ResetFourthProgress()
	{
		fourthProgress = b.Progress.NotStarted;
	}

	internal static void ResetSecondProgress()
	{
		secondProgress = b.Progress.NotStarted;
	}

	/// <summary>
	/// The stage message is set first, so if vd throws, the error handle already names this stage.
	/// Initialize reports whatever text the handle holds when an exception reaches it.
	/// </summary>
	[global::System.Security.SecuritySafeCritical]
	internal static unsafe void InitializeDefaultDomain(b.LanguageSupport* _This)
	{
		SetErrorString((ec*)_This, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
		vd();
	}

	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static unsafe void InitializeUninitializer(b.LanguageSupport* _This)
	{
		SetErrorString((ec*)_This, "The C++ module failed to load during registration for the unload events.\n");
		AddUnloadHandler(new global::System.EventHandler(OnDomainUnload));
	}

	[global::System.Security.SecurityCritical]
	internal static void AppExit()
	{
		_app_exit_callback();
	}

	/// <summary>
	/// _exit_callback runs before any state is cleared. _cexit and the reset to uninitialized
	/// happen only while ms is set, and ms is cleared after them, so a repeated call skips them.
	/// Clearing mp and mv lets the matching clauses of NeedsInitialization pass again. Always
	/// returns 0.
	/// </summary>
	[global::System.Security.SecurityCritical]
	internal static unsafe int DomainExitCallback(void* cookie)
	{
		_exit_callback();
		mp = false;
		if (ms)
		{
			_cexit();
			__scrt_current_native_startup_state = __scrt_native_startup_state.uninitialized;
			ms = false;
		}
		mv = false;
		return 0;
	}

	/// <summary>
	/// Runs its body at most once per reset of uninitializeEntered, and only while
	/// unloadHandlerArmed is nonzero. It always calls AppExit, but calls vu only when decrementing
	/// mq reaches zero. With two loads counted, mq goes from 2 to 1 with no vu, and only a later
	/// decrement to 0, here or in Cleanup, triggers it.
	/// </summary>
	[global::System.Runtime.ConstrainedExecution.ReliabilityContract(global::System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, global::System.Runtime.ConstrainedExecution.Cer.Success)]
	[global::System.Security.SecurityCritical]
	[global::System.Runtime.ConstrainedExecution.PrePrepareMethod]
	internal static void OnDomainUnload(object A_0, global::System.EventArgs A_1)
	{
		if (unloadHandlerArmed != 0 && global::System.Threading.Interlocked.Exchange(ref uninitializeEntered, 1) == 0)
		{
			bool lastReference = global::System.Threading.Interlocked.Decrement(ref mq) == 0;
			AppExit();
			if (lastReference)
			{
				vu();
			}
		}
	}

	/// <summary>
	/// Undoes the count Initialize added, with the same zero check as OnDomainUnload. Any exception
	/// from this teardown, including a non-Exception throw caught by the bare catch, is rethrown as
	/// a ModuleLoadExceptionHandlerException that carries the original load failure. In that case
	/// the caller's own ModuleLoadException is never thrown.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[global::System.Runtime.ConstrainedExecution.ReliabilityContract(global::System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, global::System.Runtime.ConstrainedExecution.Cer.Success)]
	[DebuggerStepThrough]
	internal static unsafe void Cleanup(b.LanguageSupport* _This, global::System.Exception innerException)
	{
		try
		{
			bool lastReference = global::System.Threading.Interlocked.Decrement(ref mq) == 0;
			AppExit();
			if (lastReference)
			{
				vu();
			}
		}
		catch (global::System.Exception ex)
		{
			ThrowNestedLoadException(innerException, ex);
		}
		catch
		{
			ThrowNestedLoadException(innerException, null);
		}
	}

	[global::System.Security.SecurityCritical]
	internal static unsafe b.LanguageSupport* ConstructLanguageSupport(b.LanguageSupport* _This)
	{
		AllocErrorHandle((ec*)_This);
		return _This;
	}

	[global::System.Security.SecurityCritical]
	internal static unsafe void DestroyLanguageSupport(b.LanguageSupport* _This)
	{
		FreeErrorHandle((ec*)_This);
	}

	/// <summary>
	/// Counts the module as loaded before vr runs, so a failure can be undone by Cleanup. The
	/// increment and add_refCount = true sit together in the finally of an empty try inside a
	/// constrained region, so a thread abort cannot split them and Cleanup only lowers a count that
	/// was raised. Any failure becomes a ModuleLoadException whose message is the last text stored
	/// in the error handle.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Runtime.ConstrainedExecution.ReliabilityContract(global::System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, global::System.Runtime.ConstrainedExecution.Cer.Success)]
	[global::System.Security.SecurityCritical]
	internal static unsafe void Initialize(b.LanguageSupport* _This)
	{
		bool add_refCount = false;
		global::System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
		try
		{
			SetErrorString((ec*)_This, "The C++ module failed to load.\n");
			global::System.Runtime.CompilerServices.RuntimeHelpers.PrepareConstrainedRegions();
			try
			{
			}
			finally
			{
				global::System.Threading.Interlocked.Increment(ref mq);
				add_refCount = true;
			}
			vr(_This);
		}
		catch (global::System.Exception ex)
		{
			if (add_refCount)
			{
				Cleanup(_This, ex);
			}
			ThrowLoadException(GetErrorString((ec*)_This), ex);
		}
		catch
		{
			if (add_refCount)
			{
				Cleanup(_This, null);
			}
			ThrowLoadException(GetErrorString((ec*)_This), (global::System.Exception)null);
		}
	}

	/// <summary>
	/// Returns the string the handle currently targets. It returns null before any SetErrorString,
	/// and the cast throws InvalidCastException if something other than a string was stored.
	/// </summary>
	[global::System.Security.SecuritySafeCritical]
	internal static unsafe string GetErrorString(ec* This)
	{
		global::System.IntPtr k = new global::System.IntPtr(*(void**)This);
		global::System.Runtime.InteropServices.GCHandle handle = (global::System.Runtime.InteropServices.GCHandle)k;
		return (string)handle.Target;
	}

	/// <summary>
	/// Retargets the existing handle instead of allocating a new one, so AllocErrorHandle must have
	/// run first; ConstructLanguageSupport does that.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static unsafe ec* SetErrorString(ec* This, string t)
	{
		global::System.IntPtr k = new global::System.IntPtr(*(void**)This);
		global::System.Runtime.InteropServices.GCHandle handle = (global::System.Runtime.InteropServices.GCHandle)k;
		handle.Target = (object)t;
		return This;
	}

	/// <summary>
	/// Frees the handle and zeroes the slot. After this, GetErrorString and SetErrorString on the
	/// same slot throw, so DestroyLanguageSupport has to come last.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static unsafe void FreeErrorHandle(ec* This)
	{
		global::System.IntPtr k = new global::System.IntPtr(*(void**)This);
		global::System.Runtime.InteropServices.GCHandle handle = (global::System.Runtime.InteropServices.GCHandle)k;
		handle.Free();
		*(long*)This = 0L;
	}

	/// <summary>
	/// Allocates a handle with a null target, giving SetErrorString a slot to retarget.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Security.SecuritySafeCritical]
	internal static unsafe ec* AllocErrorHandle(ec* This)
	{
		global::System.IntPtr k = (global::System.IntPtr)global::System.Runtime.InteropServices.GCHandle.Alloc((object)null);
		*(void**)This = k.ToPointer();
		return This;
	}

	/// <summary>
	/// Widens count to ulong and forwards to the overload that takes a ulong count.
	/// </summary>
	[global::System.Runtime.ConstrainedExecution.ReliabilityContract(global::System.Runtime.ConstrainedExecution.Consistency.WillNotCorruptState, global::System.Runtime.ConstrainedExecution.Cer.Success)]
	[global::System.Security.SecurityCritical]
	internal static unsafe void __ehvec_dtor(void* ptr, ulong size, int count, delegate*<void*, void> destructor)
	{
		__ehvec_dtor(ptr, size, (ulong)count, destructor);
	}

	/// <summary>
	/// Rebuilds the GCHandle from the stored raw value and boxes it as a ValueType. Returns null
	/// when lockHandle is null.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static unsafe global::System.ValueType GetLockHandle()
	{
		if (lockHandle != null)
		{
			global::System.IntPtr k = new global::System.IntPtr(lockHandle);
			return (global::System.ValueType)global::System.Runtime.InteropServices.GCHandle.FromIntPtr(k);
		}
		return null;
	}

	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static unsafe void ResetLock(object value)
	{
		lockHandle = null;
		wh(value);
	}

	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool HasLock()
	{
		return wi() != null;
	}

	/// <summary>
	/// A missing lock, as HasLock judges it, restarts the count. The first call creates a new
	/// object and leaves lockRefCount at 1, and each further call adds 1, so three calls give 3.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static void AddLockRef()
	{
		if (!HasLock())
		{
			ResetLock(new object());
			lockRefCount = 0;
		}
		lockRefCount = lockRefCount + 1;
	}

	/// <summary>
	/// Only reaching exactly 0 calls wj. From 1 the count drops to 0 and wj runs; from 3 it drops
	/// to 2 and nothing else happens. A call at 0 takes the count to -1 without calling wj.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static void ReleaseLockRef()
	{
		lockRefCount = lockRefCount - 1;
		if (lockRefCount == 0)
		{
			wj();
		}
	}

	/// <summary>
	/// Monitor.Enter throws ArgumentNullException if wi() returns null, which is why TryEnterLock
	/// checks HasLock first.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static void EnterLock()
	{
		global::System.Threading.Monitor.Enter(wi());
	}

	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static void ExitLock()
	{
		global::System.Threading.Monitor.Exit(wi());
	}

	/// <summary>
	/// Enters the monitor only if a lock object exists and reports whether it did, so callers can
	/// pair the result with TryExitLock. With no lock it neither blocks nor throws.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool TryEnterLock()
	{
		bool entered = false;
		if (HasLock())
		{
			EnterLock();
			entered = true;
		}
		return entered;
	}

	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool TryExitLock()
	{
		bool exited = false;
		if (HasLock())
		{
			ExitLock();
			exited = true;
		}
		return exited;
	}

	/// <summary>
	/// Adds a reference, creating the lock object if none exists, then reports whether one is
	/// present. Each call that adds a reference is balanced by ReleaseLock.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	internal static bool AcquireLock()
	{
		AddLockRef();
		return HasLock();
	}

	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static void ReleaseLock()
	{
		ReleaseLockRef();
	}

	/// <summary>
	/// Sets up the list and returns 1 only when AcquireLock succeeds, otherwise 0.
	/// AllocHGlobal(256) gives room for 32 entries of 8 bytes, so oz is set to 32. The encoded
	/// block pointer goes to oy and is copied to pc, so both start with the same value.
	/// </summary>
	[DebuggerStepThrough]
	[global::System.Security.SecurityCritical]
	internal static unsafe int _initatexit_m()
	{
		int result = 0;
		if (AcquireLock() == true)
		{
			global::System.IntPtr block = global::System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
			oy = (delegate*<void>*)EncodePointer(block.ToPointer());
			pc = oy;
			oz = 32ul;
			result = 1;
		}
		return result;
	}

	/// <summary>
	/// Same setup as _initatexit_m for the app-domain fields. It returns 1 even when AcquireLock
	/// fails, and in that case the fields are left untouched.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static unsafe int _initatexit_app_domain()
	{
		if (AcquireLock() == true)
		{
			global::System.IntPtr block = global::System.Runtime.InteropServices.Marshal.AllocHGlobal(256);
			__onexitbegin_app_domain = (delegate*<void>*)EncodePointer(block.ToPointer());
			__onexitend_app_domain = __onexitbegin_app_domain;
			__exit_list_size_app_domain = 32ul;
		}
		return 1;
	}

	/// <summary>
	/// Returns the handle of the module that defines b.ThisModule; ResolveMethod resolves its
	/// tokens against it.
	/// </summary>
	[DebuggerStepThrough]
	internal static global::System.ModuleHandle GetModuleHandle()
	{
		return typeof(b.ThisModule).Module.ModuleHandle;
	}

	/// <summary>
	/// The parameter is not a callable address. Its numeric value, truncated to 32 bits, is a
	/// metadata method token that is resolved within this module. The native entry point of the
	/// resolved method is returned as a function pointer; an invalid token makes
	/// ResolveMethodHandle throw.
	/// </summary>
	[global::System.Security.SecurityCritical]
	[DebuggerStepThrough]
	internal static unsafe delegate*<void*> ResolveMethod(delegate*<void*> methodToken)
	{
		global::System.ModuleHandle module = GetModuleHandle();
		global::System.RuntimeMethodHandle method = module.ResolveMethodHandle((int)(nint)methodToken);
		global::System.IntPtr pointer = method.GetFunctionPointer();
		return (delegate*<void*>)pointer.ToPointer();
	}
}
