/*
 * Declares managed views of COM interfaces so C# code can drive an editor component, a
 * relationship wizard and a resource loader through runtime-callable wrappers. `_MiniCubeEditor`
 * is a dual interface of `get_`/`set_` method pairs, each pair sharing one DispId, plus
 * `CreateCube` and `EditCube`. `MiniCubeEditor`, `RW` and `IMCEResources` repeat the Guid of the
 * interface they extend and name a CoClass, which lets C# code write `new MiniCubeEditor()` and
 * get the matching class object. Strings cross as BSTRs and nearly every argument is passed by
 * reference, so the component can write values back. Warning 1591, missing XML comments, is off
 * for the file.
 */
#pragma warning disable 1591

// The interfaces, delegate and enum of the mce type library that the classes in
// Interop.mce.cs and Interop.mce_cs.cs implement or name, with only the members those classes
// implement or call. The type library is not in the repository: the Guid values of _MiniCubeEditor,
// __MiniCubeEditor, _RW and _IMCEResources are placeholders, not its interface ids, and
// rwDirection.rwEither = 0 is a guess.

namespace mce
{
	/// <summary>
	/// _MiniCubeEditor Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("7090119C-F1A1-43A1-82B8-2854DB5B42F5")]
	public interface _MiniCubeEditor
	{
		/// <summary>
		/// This getter and the setter below share one DispId. C# sees them as two plain methods,
		/// not as a property, so callers write `get_CubeFilePath()` and `set_CubeFilePath(ref s)`.
		/// FHidden only hides the member in type-library browsers and does not change how the call
		/// is made.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027097)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_CubeFilePath();

		/// <summary>
		/// The value travels by reference as a BSTR marked In and Out. The caller passes a string
		/// variable, and whatever the component leaves in p0 is copied back into that variable
		/// after the call.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027097)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_CubeFilePath([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// A bool on a COM interface is marshaled as a VARIANT_BOOL by default, where 0 reads as
		/// false and -1 as true.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027096)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_ShowOutputChoice();

		/// <summary>
		/// The flag goes in by reference, so the caller needs a bool variable, and that variable
		/// holds the component's value of p0 once the call returns.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027096)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_ShowOutputChoice([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// The string comes back as a BSTR that the marshaler copies into a managed string and
		/// frees. A null BSTR arrives as a null string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027095)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_FinishMessage();

		/// <summary>
		/// Unlike the getter just above, the setter is declared second here. For a dual interface
		/// the runtime binds each method to a vtable slot in declaration order, so this order is
		/// part of the layout calls depend on.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027095)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_FinishMessage([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// This pair puts the setter first, the reverse of `CubeFilePath`. Swapping these two lines
		/// would send each call to the other native slot.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027091)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_DCubeConnectionString([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the same value the setter above stores, through the same DispId.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027091)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_DCubeConnectionString();

		/// <summary>
		/// A null managed string crosses as a null BSTR. The component's handling of that case is
		/// its own.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027089)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_CubeName([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Like the other string getters, this returns a fresh managed copy, so changing the
		/// returned string does not affect the component.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027089)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_CubeName();

		/// <summary>
		/// `RDBConnectionString` and `RDBCommandString` below follow the setter-first order of
		/// `DCubeConnectionString`.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027088)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_RDBConnectionString([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		[global::System.Runtime.InteropServices.DispId(1745027088)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_RDBConnectionString();

		/// <summary>
		/// The component may rewrite p0, and the caller's variable then holds the rewritten text.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027087)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_RDBCommandString([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		[global::System.Runtime.InteropServices.DispId(1745027087)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_RDBCommandString();

		/// <summary>
		/// `DeferDimensions`, `DeferData`, `AsyncFetch` and `NoHoverSelect` are four setter-first
		/// bool pairs, each on its own DispId.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027086)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_DeferDimensions([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027086)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_DeferDimensions();

		/// <summary>
		/// After the call the caller's bool variable reflects whatever the component wrote to p0,
		/// which may differ from the value passed in.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027085)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_DeferData([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027085)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_DeferData();

		/// <summary>
		/// The call blocks until the component returns control, whatever value is passed.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027084)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_AsyncFetch([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027084)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_AsyncFetch();

		/// <summary>
		/// Declared setter first, like the other bool pairs in this run.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027083)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_NoHoverSelect([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027083)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_NoHoverSelect();

		/// <summary>
		/// `Caption` is a setter-first string pair, marshaled as a BSTR in both directions.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027082)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_Caption([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		[global::System.Runtime.InteropServices.DispId(1745027082)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_Caption();

		/// <summary>
		/// `ShowOverview`, `ShowOptions`, `ShowStepNumbers` and `EnableFinishButton` are four
		/// further setter-first bool pairs. Each pair shares one DispId, and the ids differ between
		/// pairs.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027081)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_ShowOverview([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027081)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_ShowOverview();

		/// <summary>
		/// p0 is In and Out, so it must be a variable and not a literal, unless C#'s omit-ref rule
		/// for COM methods lets the compiler pass a temporary.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027080)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_ShowOptions([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027080)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_ShowOptions();

		/// <summary>
		/// Any change the component makes to p0 is written back to the caller's variable.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027079)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_ShowStepNumbers([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027079)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_ShowStepNumbers();

		/// <summary>
		/// As with the other flags, the managed bool maps to a VARIANT_BOOL on the way in and back.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027078)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_EnableFinishButton([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		[global::System.Runtime.InteropServices.DispId(1745027078)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		bool get_EnableFinishButton();

		/// <summary>
		/// A setter is declared for `LastErrorText`, so managed code can write this text as well as
		/// read it.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027077)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_LastErrorText([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the text as a new managed string after each call.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027077)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_LastErrorText();

		/// <summary>
		/// The locale is a 32-bit int passed by reference, so `int.MinValue` to `int.MaxValue` all
		/// cross unchanged.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027076)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_LocaleID([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  int p0);

		/// <summary>
		/// Getter for the same DispId as the setter above.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027076)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		int get_LocaleID();

		/// <summary>
		/// Both arguments are optional and carry declared defaults. Because the interface is
		/// ComImport, C# lets a caller omit them or pass plain strings without `ref`. In that case
		/// the compiler uses temporaries, and any text the component writes back is discarded. The
		/// call returns a `StatusCode` value from the component.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809371)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		mce.StatusCode CreateCube([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBConnection, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBCommand);

		/// <summary>
		/// The five arguments are positional in this order: `DCubeConnectionString`, `CubeName`,
		/// `RDBConnection`, `RDBCommand`, `InitialStep`. Trailing ones can be omitted, and an
		/// omitted argument is sent as its declared default; for `InitialStep` that is 0.
		/// `InitialStep` is a 32-bit int passed by reference like the strings.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809372)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		mce.StatusCode EditCube([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string DCubeConnectionString, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string CubeName, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBConnection, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBCommand, [global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue(0)] ref  int InitialStep);
	}

	/// <summary>
	/// MiniCubeEditor Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("7090119C-F1A1-43A1-82B8-2854DB5B42F5")]
	[global::System.Runtime.InteropServices.CoClass(typeof(mce.MiniCubeEditorClass))]
	public interface MiniCubeEditor : mce._MiniCubeEditor
	{
	}

	/// <summary>
	/// __MiniCubeEditor Interface (event source)
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.InterfaceType(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("B4356A0B-9EB7-48CD-9E0B-73280F621969")]
	public interface __MiniCubeEditor
	{
		/// <summary>
		/// `__MiniCubeEditor` is an IDispatch-only interface, so `ShowHelp` is reached through
		/// `IDispatch::Invoke` rather than a vtable slot. The int and the BSTR both pass by
		/// reference in both directions.
		/// </summary>
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void ShowHelp([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  int a, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string b);
	}

	/// <summary>
	/// Mirrors `ShowHelp`'s two by-reference parameters, so a handler of this type receives the
	/// same int and string. ComVisible(false) keeps the delegate out of any exported type library.
	/// </summary>
	[global::System.Runtime.InteropServices.ComVisible(false)]
	public delegate void __MiniCubeEditor_ShowHelpEventHandler(ref  int a, ref  string b);

	/// <summary>
	/// Hidden and not COM-visible, this interface declares no members. As declared, it offers no
	/// `add` or `remove` accessors for a `ShowHelp` handler.
	/// </summary>
	[global::System.Runtime.InteropServices.ComVisible(false)]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public interface __MiniCubeEditor_Event
	{
	}

	/// <summary>
	/// _RW Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("F555268B-39D5-47A6-ABC5-4F083104DD2E")]
	public interface _RW
	{
		/// <summary>
		/// All eight arguments are In and Out by reference. dsc crosses as an IDispatch pointer,
		/// `Schemas` and `PageSources` as VARIANTs, and the two `OWC` arguments as interface
		/// pointers that the component can set for the caller to read after the call. `Direction`
		/// is optional and defaults to `rwEither`, so a C# caller may leave it off.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809353)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void RelWiz([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object dsc, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string RecordsetDef, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string DropRowSource, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object Schemas, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object PageSources, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  OWC.SchemaRelationship ReturnSchemaRelationship, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  OWC.PageRowsource ReturnPageRowSource, [global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue(rwDirection.rwEither)] ref  mce.rwDirection Direction);
	}

	/// <summary>
	/// RW Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("F555268B-39D5-47A6-ABC5-4F083104DD2E")]
	[global::System.Runtime.InteropServices.CoClass(typeof(mce.RWClass))]
	public interface RW : mce._RW
	{
	}

	/// <summary>
	/// The enum has an int underlying type, matching the 32-bit enum size COM uses.
	/// </summary>
	public enum rwDirection
	{
		/// <summary>
		/// As 0, this member also equals `default(rwDirection)`, so an unassigned `rwDirection`
		/// field compares equal to it.
		/// </summary>
		rwEither = 0,
	}

	/// <summary>
	/// IMCEResource Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("5D62A649-0FB0-11D2-8DB2-006097DBEFEF")]
	[global::System.Runtime.InteropServices.CoClass(typeof(mce.IMCEResourceClass))]
	public interface IMCEResource : mce._IMCEResource
	{
	}

	/// <summary>
	/// CCSProperties Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("5D62A64A-0FB0-11D2-8DB2-006097DBEFEF")]
	[global::System.Runtime.InteropServices.CoClass(typeof(mce.CCSPropertiesClass))]
	public interface CCSProperties : mce._CCSProperties
	{
	}

	/// <summary>
	/// CCSproperty Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("5D62A64B-0FB0-11D2-8DB2-006097DBEFEF")]
	[global::System.Runtime.InteropServices.CoClass(typeof(mce.CCSpropertyClass))]
	public interface CCSproperty : mce._CCSproperty
	{
	}

	/// <summary>
	/// _IMCEResources Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("1D7D99F7-3E03-498A-9016-67EBF11F8736")]
	public interface _IMCEResources
	{
		/// <summary>
		/// Index is a 16-bit short passed by reference, so only values from -32768 to 32767 can be
		/// sent. The string comes back as a BSTR copied into a managed string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809344)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		string LoadResString([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index);

		/// <summary>
		/// The picture comes back as an interface pointer wrapped in a runtime-callable wrapper
		/// over `stdole.StdPicture`. The underlying COM object lives as long as that wrapper holds
		/// its reference.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809345)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		stdole.StdPicture LoadResCursor([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index);
	}

	/// <summary>
	/// IMCEResources Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("1D7D99F7-3E03-498A-9016-67EBF11F8736")]
	[global::System.Runtime.InteropServices.CoClass(typeof(mce.IMCEResourcesClass))]
	public interface IMCEResources : mce._IMCEResources
	{
	}
}
#pragma warning restore 1591
