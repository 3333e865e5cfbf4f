/*
 * Declares managed wrappers for a COM component. One sink class passes the editor's ShowHelp event
 * to a delegate. Several creatable COM classes cover a keyed property collection, a single
 * property and resource loading, and enums name column kinds, summaries, date kinds and error
 * codes. Each extern method has no managed body: the runtime hands the call to the COM object
 * behind the instance, using the given DispId and marshaling. Creating one of these classes with
 * new starts the COM class named by its Guid.
 */
namespace mce
{
    using VBRUN;
    using OWC;

    using System;

    using System.Reflection;

    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    using stdole;

    using System.Collections;



    /// <summary>
    /// Class __MiniCubeEditor_SinkHelper.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __MiniCubeEditor_SinkHelper : __MiniCubeEditor
    {
        /// <summary>
        /// Handler that ShowHelp invokes; while it is null, the event is dropped.
        /// </summary>
        public __MiniCubeEditor_ShowHelpEventHandler m_ShowHelpDelegate;

        /// <summary>
        /// Public slot where outside code can keep a number with this sink; the constructor sets it
        /// to 0 and nothing here reads it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Calls the delegate with the same ref arguments, so any value it writes to a or b reaches
        /// the event's source; with no delegate it returns and leaves both untouched.
        /// </summary>
        public void ShowHelp(ref int a, ref string b)
        {
            if ((this.m_ShowHelpDelegate != null))
            {
                this.m_ShowHelpDelegate(ref a, ref b);
                return;
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly can build a sink, and each new one starts with
        /// no handler and a zero cookie.
        /// </summary>
        internal __MiniCubeEditor_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ShowHelpDelegate = null;
        }
    }



    /// <summary>
    /// Class CCSPropertiesClass.
    /// </summary>
    [Guid("4E7F49AF-E4B5-11D1-8D9D-006097DBEFEF")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CCSPropertiesClass : _CCSProperties, CCSProperties, IEnumerable
    {

        /// <summary>
        /// The name travels as a BSTR by reference, so the COM side may rewrite the caller's string
        /// before the CCSproperty interface comes back.
        /// </summary>
        [DispId(1610809345)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern CCSproperty Add([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strCSPropertyName);

        /// <summary>
        /// The key or index is marshaled as a VARIANT, so a number or a string can both be passed
        /// in the object.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vntIndexKey);

        /// <summary>
        /// DispId -4 is the standard COM enumerator id; the custom marshaler wraps the returned
        /// enumerator as an IEnumerator, which is what lets foreach walk the collection.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Class CCSpropertyClass.
    /// </summary>
    [Guid("4E7F49AD-E4B5-11D1-8D9D-006097DBEFEF")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [DefaultMember("Value")]
    public class CCSpropertyClass : _CCSproperty, CCSproperty
    {


        /// <summary>
        /// Getter and setter share one DispId, the way COM pairs a property's get and put; Name
        /// uses 1745027073 and Key one less.
        /// </summary>
        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern string get_Name();

        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_Name([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027072)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern string get_Key();

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_Key([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// DispId 0 is the COM default-value id, matching DefaultMember Value, so a late-bound
        /// access with no member name reaches Value.
        /// </summary>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern string get_Value();

        [DispId(0)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_Value([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
    }



    /// <summary>
    /// Enum ColumnSummaryType
    /// </summary>
    [Guid("4E7F49BC-E4B5-11D1-8D9D-006097DBEFEF")]
    public enum ColumnSummaryType
    {

        /// <summary>
        /// These ordinals, 0 to 3, are what cross to COM, so renaming a member is harmless but
        /// changing a number is not.
        /// </summary>
        mceSummarizeNumeric = 0,

        mceSummarizeCharacter = 1,

        mceSummarizeDate = 2,

        mceSummarizeBinary = 3,
    }

    /// <summary>
    /// Enum ColumnType
    /// </summary>
    [Guid("4E7F49BA-E4B5-11D1-8D9D-006097DBEFEF")]
    public enum ColumnType
    {

        /// <summary>
        /// Values 0 to 2 are passed to and from COM as they stand.
        /// </summary>
        mceDimension = 0,

        mceMeasure = 1,

        mceMeasureUnique = 2,
    }

    /// <summary>
    /// Enum DateType
    /// </summary>
    [Guid("4E7F49BB-E4B5-11D1-8D9D-006097DBEFEF")]
    public enum DateType
    {

        /// <summary>
        /// mcedNone at 0 is also the value of any DateType field that is never assigned.
        /// </summary>
        mcedNone = 0,

        mcedDateTime = 1,

        mcedDate = 2,

        mcedTime = 3,
    }

    /// <summary>
    /// Enum ErrorCode
    /// </summary>
    [Guid("4E7F49BD-E4B5-11D1-8D9D-006097DBEFEF")]
    public enum ErrorCode
    {

        /// <summary>
        /// The codes climb by one, from -2147221404 here to -2147221399 for mceNoCube; code that
        /// matches an error by its number needs them exactly as written.
        /// </summary>
        mceInsufficientInformation = -2147221404,

        mceDuplicateDataFieldName = -2147221403,

        mceBlankDataFieldName = -2147221402,

        mceBadSQL = -2147221401,

        mceBadConnectionString = -2147221400,

        mceNoCube = -2147221399,
    }

    /// <summary>
    /// Class IMCEResourceClass.
    /// </summary>
    [Guid("4E7F49B6-E4B5-11D1-8D9D-006097DBEFEF")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComConversionLoss()]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class IMCEResourceClass : _IMCEResource, IMCEResource
    {

        /// <summary>
        /// Index is a short passed by reference, so the COM side can change the caller's variable.
        /// </summary>
        [DispId(1610809345)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string LoadResString([In, Out] ref short Index);

        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern StdPicture LoadResCursor([In, Out] ref short Index);

        /// <summary>
        /// The result is a VARIANT received as object, so its runtime type depends on what the COM
        /// side returns.
        /// </summary>
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern object LoadResData([In, Out] ref short Index, [In, Out] ref short rType);

        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern StdPicture LoadResIcon([In, Out] ref short Index);

        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern StdPicture LoadResBitmap([In, Out] ref short Index);

        /// <summary>
        /// hImage is an int handle passed by reference, while picType goes in by value only.
        /// </summary>
        [DispId(1610809350)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern StdPicture ImageToPicture([In, Out] ref int hImage, [In] PictureTypeConstants picType);
    }

    /// <summary>
    /// Class IMCEResourcesClass.
    /// </summary>
    [Guid("5D62A639-0FB0-11D2-8DB2-006097DBEFEF")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class IMCEResourcesClass : _IMCEResources, IMCEResources
    {

        /// <summary>
        /// This same call uses DispId 1610809344, one less than in IMCEResourceClass, so dispatch
        /// ids cannot be swapped between the two classes.
        /// </summary>
        [DispId(1610809344)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string LoadResString([In, Out] ref short Index);

        [DispId(1610809345)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern StdPicture LoadResCursor([In, Out] ref short Index);
    }
}
