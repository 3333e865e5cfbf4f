#pragma warning disable 1591

namespace mce
{
	/// <summary>
	/// MiniCubeEditorClass
	/// </summary>
	[global::System.Runtime.InteropServices.Guid("4E7F49B8-E4B5-11D1-8D9D-006097DBEFEF")]
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.ComSourceInterfaces(typeof(mce.__MiniCubeEditor))]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[global::System.Runtime.InteropServices.ComImport]
	public class MiniCubeEditorClass : _MiniCubeEditor, mce.MiniCubeEditor, mce.__MiniCubeEditor_Event
	{
		/// <summary>
		/// Reads the path string from the COM object. The BStr return marshaling copies the native
		/// BSTR into a managed string and releases the native copy. Its DispId equals the one on
		/// set_CubeFilePath, and that shared id is how IDispatch pairs a property's get and put for
		/// late-bound callers.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027097)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_CubeFilePath();

		/// <summary>
		/// Takes the value by ref because the type library declares an in/out pointer. C# therefore
		/// needs a variable here rather than a literal or a property, and after the call that
		/// variable holds whatever the COM side left in it. A null string crosses as a null BSTR.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027097)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_CubeFilePath([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Boolean getter with no MarshalAs, so the runtime's default COM mapping for bool sets its
		/// native form. It carries SpecialName and FHidden, but no C# property wraps it, so C# code
		/// calls it as a plain method.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027096)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_ShowOutputChoice();

		/// <summary>
		/// [In][Out] on the ref parameter copies the bool in before the call and back out
		/// afterwards. The caller's variable can therefore change even though this call is a write.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027096)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_ShowOutputChoice([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Text getter using the same BSTR-to-string conversion as the other string accessors. What
		/// the text is used for is decided inside the COM object, not by anything declared here.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027095)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_FinishMessage();

		/// <summary>
		/// The caller's string is marshaled as a BSTR in both directions. If the COM side replaces
		/// it during the call, the new text overwrites the caller's variable on return.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027095)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_FinishMessage([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// A value of the same name is also the first parameter of EditCube, so it can reach the
		/// object through this setter or through that argument. How the two sources combine is
		/// decided by the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027091)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_DCubeConnectionString([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the stored string. A null BSTR from the COM side comes back as null, so callers
		/// should not assume a non-null result.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027091)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_DCubeConnectionString();

		/// <summary>
		/// Shares its DispId with get_CubeName below. If either declaration is edited, keep the ids
		/// equal, or late-bound get and put would address different members.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027089)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_CubeName([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the name as a managed string. EditCube also takes a CubeName argument, which is
		/// a separate way to supply the same kind of value.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027089)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_CubeName();

		/// <summary>
		/// The same kind of string appears as the RDBConnection argument of both CreateCube and
		/// EditCube. This setter and those arguments are separate routes into the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027088)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_RDBConnectionString([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Reads back the connection string. Like every getter in this class, it is extern and
		/// virtual and has no managed fallback, so any failure surfaces from the COM call itself.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027088)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_RDBConnectionString();

		/// <summary>
		/// Pairs with get_RDBCommandString by DispId. The value is also accepted as the RDBCommand
		/// argument of CreateCube and EditCube.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027087)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_RDBCommandString([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the command string through BSTR marshaling. Nothing in this file changes the
		/// value between a set and a get, so any transformation happens on the COM side.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027087)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_RDBCommandString();

		/// <summary>
		/// Flag setter that uses the same in/out ref pattern as the string setters. Pass a local
		/// bool, because the marshaler writes the value back into it after the call.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027086)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_DeferDimensions([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Getter for the flag set above. The return value goes through the default bool
		/// marshaling, because no MarshalAs is given.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027086)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_DeferDimensions();

		/// <summary>
		/// A separate flag from DeferDimensions, with its own DispId. Each one is stored and read
		/// independently through its own pair.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027085)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_DeferData([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Reads the flag written by set_DeferData. The getter and the setter must keep the same
		/// DispId for dispatch callers to see one property.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027085)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_DeferData();

		/// <summary>
		/// Boolean setter. What the object does differently when the flag is true is not shown by
		/// these declarations.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027084)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_AsyncFetch([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Returns the current flag value from the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027084)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_AsyncFetch();

		/// <summary>
		/// Like the other flag setters, it takes the value by ref with [In][Out] rather than by
		/// value, to match the type library's pointer parameter.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027083)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_NoHoverSelect([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Getter paired with set_NoHoverSelect through the shared DispId.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027083)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_NoHoverSelect();

		/// <summary>
		/// String setter. Because the parameter is ref, a C# caller must first store the caption in
		/// a variable, then pass that variable.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027082)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_Caption([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the caption through BSTR marshaling. A null native BSTR becomes a null managed
		/// string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027082)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_Caption();

		/// <summary>
		/// Flag setter whose DispId is one below set_Caption's. Each property in this class has its
		/// own id, and its getter and setter share it.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027081)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_ShowOverview([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Reads back the flag. This call and the setter go through the same extern InternalCall
		/// mechanism as every other member of the class.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027081)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_ShowOverview();

		/// <summary>
		/// Boolean setter using the in/out ref convention. The caller's variable may hold a
		/// different value after the call if the COM side writes back.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027080)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_ShowOptions([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Returns the flag. Its hidden type-library status does not stop direct C# calls.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027080)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_ShowOptions();

		/// <summary>
		/// Flag setter. Its DispId is distinct from ShowOptions and ShowOverview, so each display
		/// flag is a separate property on the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027079)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_ShowStepNumbers([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Getter paired with set_ShowStepNumbers.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027079)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_ShowStepNumbers();

		/// <summary>
		/// Boolean setter with the same in/out ref shape as the other flags.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027078)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_EnableFinishButton([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  bool p0);

		/// <summary>
		/// Returns the current flag from the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027078)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual bool get_EnableFinishButton();

		/// <summary>
		/// String setter for the error text. Writing it from managed code passes a BSTR in and
		/// copies any returned BSTR back into the caller's variable.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027077)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_LastErrorText([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Returns the error text. No managed code in this file fills it, so its content comes
		/// entirely from the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027077)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual string get_LastErrorText();

		/// <summary>
		/// Takes a 32-bit int by ref. It has no MarshalAs because an int maps directly to a native
		/// four-byte integer.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027076)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual void set_LocaleID([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  int p0);

		/// <summary>
		/// Returns the locale id as a plain int. The interop layer does not convert or validate the
		/// value.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027076)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		public extern virtual int get_LocaleID();

		/// <summary>
		/// Action method with two string arguments. Optional and DefaultParameterValue("") record
		/// an empty-string default for callers that honour that metadata. The result is a
		/// StatusCode: 0, 1 or 2 map to the named members below. Any other integer from the COM
		/// side still arrives, as an unnamed StatusCode value, so a switch over it should have a
		/// default branch.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809371)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public extern virtual mce.StatusCode CreateCube([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBConnection, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBCommand);

		/// <summary>
		/// Takes four optional strings, each defaulting to an empty string, and an optional int
		/// InitialStep that defaults to 0. Every argument is ref with [In][Out], so the caller's
		/// variables can come back changed. The result uses the same StatusCode convention as
		/// CreateCube.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809372)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public extern virtual mce.StatusCode EditCube([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string DCubeConnectionString, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string CubeName, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBConnection, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue("")] ref  string RDBCommand, [global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue(0)] ref  int InitialStep);
	}

	/// <summary>
	/// RWClass
	/// </summary>
	[global::System.Runtime.InteropServices.Guid("4E7F49CF-E4B5-11D1-8D9D-006097DBEFEF")]
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[global::System.Runtime.InteropServices.ComImport]
	public class RWClass : _RW, mce.RW
	{
		/// <summary>
		/// Eight ref parameters with differing marshaling. dsc travels as an IDispatch pointer,
		/// RecordsetDef and DropRowSource as BSTRs, Schemas and PageSources as VARIANTs, and the
		/// two OWC arguments as interface pointers. Direction defaults to rwDirection.rwEither. The
		/// method returns void, so any output must come back through these ref arguments.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809353)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public extern virtual void RelWiz([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object dsc, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string RecordsetDef, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string DropRowSource, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object Schemas, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object PageSources, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  OWC.SchemaRelationship ReturnSchemaRelationship, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  OWC.PageRowsource ReturnPageRowSource, [global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out][global::System.Runtime.InteropServices.Optional][global::System.Runtime.InteropServices.DefaultParameterValue(rwDirection.rwEither)] ref  mce.rwDirection Direction);
	}

	/// <summary>
	/// Enumerations
	/// </summary>
	[global::System.Runtime.InteropServices.Guid("4E7F49B9-E4B5-11D1-8D9D-006097DBEFEF")]
	public enum StatusCode
	{
		/// <summary>
		/// Zero is the value reported on success. Because the enum crosses COM as an integer,
		/// renumbering any member here would change how managed code reads the COM object's
		/// results.
		/// </summary>
		mceSuccess = 0,
		/// <summary>
		/// Value 1 from CreateCube or EditCube arrives as this member.
		/// </summary>
		mceError = 1,
		/// <summary>
		/// Value 2 is kept apart from mceError, so callers can tell this outcome from a failure by
		/// comparing against each member.
		/// </summary>
		mceCancel = 2,
	}

	/// <summary>
	/// Enumerations
	/// </summary>
	[global::System.Runtime.InteropServices.Guid("4E7F49BE-E4B5-11D1-8D9D-006097DBEFEF")]
	public enum WizardModeType
	{
		/// <summary>
		/// Zero is the default value of this enum, so an uninitialized WizardModeType field reads
		/// as this member.
		/// </summary>
		mceModeCreate = 0,
		/// <summary>
		/// Second mode value. Like StatusCode, its number must match the type library, because only
		/// the integer crosses the COM boundary.
		/// </summary>
		mceModeEdit = 1,
	}

	/// <summary>
	/// _IMCEResource Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.ComConversionLoss]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("5D62A649-0FB0-11D2-8DB2-006097DBEFEF")]
	public interface _IMCEResource
	{
		/// <summary>
		/// Index is a 16-bit short passed by ref, so it ranges from -32768 to 32767, and the caller
		/// needs a short variable rather than an int literal. The result returns as a BSTR
		/// converted to a managed string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809345)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		string LoadResString([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index);

		/// <summary>
		/// Returns a stdole.StdPicture interface pointer, wrapped as a runtime callable wrapper. It
		/// takes the same ref short index as LoadResString.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809346)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		stdole.StdPicture LoadResCursor([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index);

		/// <summary>
		/// Takes two ref shorts, an index and a type. It returns a VARIANT (UnmanagedType.Struct),
		/// so the managed type of the result depends on what the COM side stores; for example, a
		/// SAFEARRAY of bytes arrives as byte[].
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809347)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		object LoadResData([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index, [global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short rType);

		/// <summary>
		/// Same signature shape as LoadResCursor, also returning a StdPicture interface pointer.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809348)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		stdole.StdPicture LoadResIcon([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index);

		/// <summary>
		/// Third StdPicture loader with the same single ref short index. The three differ only in
		/// DispId and name, so calling the wrong one still compiles.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809349)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		stdole.StdPicture LoadResBitmap([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  short Index);

		/// <summary>
		/// hImage is a ref int. picType is the only parameter in this interface marked [In] alone
		/// and passed by value, so nothing flows back through it. The result is returned as a
		/// StdPicture interface.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809350)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		stdole.StdPicture ImageToPicture([global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  int hImage, [global::System.Runtime.InteropServices.In] VBRUN.PictureTypeConstants picType);
	}

	/// <summary>
	/// _CCSProperties Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Runtime.InteropServices.Guid("5D62A64A-0FB0-11D2-8DB2-006097DBEFEF")]
	public interface _CCSProperties : global::System.Collections.IEnumerable
	{
		/// <summary>
		/// Sends the name as an in/out BSTR and returns the new item as a CCSproperty interface
		/// pointer. What happens when the name already exists is decided by the COM object.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809345)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		mce.CCSproperty Add([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string strCSPropertyName);

		/// <summary>
		/// The argument is marshaled as a VARIANT, so either a number or a string can be passed.
		/// The interop layer does no lookup; matching happens on the COM side.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1610809346)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void Remove([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  object vntIndexKey);

		/// <summary>
		/// DispId -4 is the standard COM id for an enumerator. The EnumeratorToEnumVariantMarshaler
		/// wraps the returned IEnumVARIANT as a managed IEnumerator. Because the interface also
		/// inherits IEnumerable, foreach over a _CCSProperties works through this method.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(-4)]
		[global::System.Runtime.InteropServices.TypeLibFunc(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		global::System.Collections.IEnumerator GetEnumerator();
	}

	/// <summary>
	/// _CCSproperty Interface
	/// </summary>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
	[global::System.Reflection.DefaultMember("Value")]
	[global::System.Runtime.InteropServices.Guid("5D62A64B-0FB0-11D2-8DB2-006097DBEFEF")]
	public interface _CCSproperty
	{
		/// <summary>
		/// Reads the item's name as a BSTR. It shares its DispId with set_Name below.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027073)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_Name();

		/// <summary>
		/// Name setter using the same ref BSTR convention as elsewhere. The caller's variable may
		/// be overwritten on return.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027073)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_Name([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// Key getter. Its DispId sits just below Name's, and it is a separate property from the
		/// name.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027072)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_Key();

		/// <summary>
		/// Writes the key by ref. Keep its DispId equal to get_Key's if it is edited.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(1745027072)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_Key([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);

		/// <summary>
		/// DispId 0 is the COM default-member id, which matches the DefaultMember("Value")
		/// attribute on the interface. A late-bound caller that reads the object itself as a value
		/// gets this string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(0)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		string get_Value();

		/// <summary>
		/// Setter for the default member. A late-bound assignment to the object without a member
		/// name is routed here through DispId 0.
		/// </summary>
		[global::System.Runtime.InteropServices.DispId(0)]
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[global::System.Runtime.CompilerServices.SpecialName]
		void set_Value([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)][global::System.Runtime.InteropServices.In][global::System.Runtime.InteropServices.Out] ref  string p0);
	}

}
#pragma warning restore 1591
