/*
 * Declares COM interop bindings for a land-design object model: interfaces for feature lines, 3D
 * points, collections of point description key sets and point styles, plus enums whose integer
 * values cross the COM boundary. Each interface is ComImport, so the runtime builds every call
 * from the GUIDs, DispIds and MarshalAs attributes instead of from managed bodies, and no member
 * here holds logic or state. Strings travel as BSTRs, while points and point lists travel as
 * VARIANTs typed as object. Warning 1591 is turned off because these public members carry no XML
 * documentation.
 */
#pragma warning disable 1591

using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AEC.Interop.Base;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AECC.Interop.Land
{
    [ComImport, Guid("E932044F-0087-4186-8DF9-3D5372B7DC57")]
    public partial interface IAeccLandFeatureLine : IAeccEntity
    {
        /// <summary>
        /// Inherited members are redeclared with new because a ComImport interface does not inherit
        /// its base interface's slots, so each must reappear here in the type library's order or
        /// calls land on the wrong slot.
        /// </summary>
        new string Handle { [DispId(1024), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(1028), MethodImpl(MethodImplOptions.InternalCall)]
        new void Delete();
        new long ObjectID { [DispId(1029), MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// The color is passed as an interface pointer in both directions, unlike the BSTR strings
        /// declared around it.
        /// </summary>
        new AcadAcCmColor TrueColor { [DispId(1302), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(1302), MethodImpl(MethodImplOptions.InternalCall)] set; }
        new string Layer { [DispId(1281), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(1281), MethodImpl(MethodImplOptions.InternalCall)] set; }
        new string Linetype { [DispId(1282), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(1282), MethodImpl(MethodImplOptions.InternalCall)] set; }
        new double LinetypeScale { [DispId(1283), MethodImpl(MethodImplOptions.InternalCall)] get; [param: In] [DispId(1283), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1296), MethodImpl(MethodImplOptions.InternalCall)]
        new void Update();
        new ACAD_LWEIGHT Lineweight { [DispId(1300), MethodImpl(MethodImplOptions.InternalCall)] get; [param: In] [DispId(1300), MethodImpl(MethodImplOptions.InternalCall)] set; }
        new string Material { [DispId(1399), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(1399), MethodImpl(MethodImplOptions.InternalCall)] set; }
        new string DisplayName { [DispId(10000052), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        int PIPointsCount { [DispId(10061201), MethodImpl(MethodImplOptions.InternalCall)] get; }
        double Length2D { [DispId(10061203), MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// The result is a VARIANT boxed as object, so callers must cast its contents themselves;
        /// the default pointType requests every point kind, so a call with no argument returns all
        /// of them.
        /// </summary>
        [DispId(10061209), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetPoints([In] AeccLandFeatureLinePointType pointType = AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll);

        /// <summary>
        /// The single point goes in as a VARIANT, while SetPointsElevation below takes one VARIANT
        /// holding several points so they are set in a single call.
        /// </summary>
        [DispId(10061210), MethodImpl(MethodImplOptions.InternalCall)]
        void SetPointElevation([In, MarshalAs(UnmanagedType.Struct)] object varPoint);

        [DispId(10061211), MethodImpl(MethodImplOptions.InternalCall)]
        void SetPointsElevation([In, MarshalAs(UnmanagedType.Struct)] object varPoints);

        [DispId(10061212), MethodImpl(MethodImplOptions.InternalCall)]
        void SetElevationsFromOffsetSource([In, MarshalAs(UnmanagedType.Interface)] AcadEntity pOffsetTarget);

        /// <summary>
        /// The point to insert and the methods below that find an existing point all take the same
        /// kind of VARIANT location argument.
        /// </summary>
        [DispId(10061213), MethodImpl(MethodImplOptions.InternalCall)]
        void InsertFeaturePoint([In, MarshalAs(UnmanagedType.Struct)] object varPoint, [In] AeccLandFeatureLinePointType pointType);

        [DispId(10061215), MethodImpl(MethodImplOptions.InternalCall)]
        void DeleteFeaturePoint([In, MarshalAs(UnmanagedType.Struct)] object varPoint);

        [DispId(10061217), MethodImpl(MethodImplOptions.InternalCall)]
        double Get2dDistanceAtPoint([In, MarshalAs(UnmanagedType.Struct)] object varPoint);

        [DispId(10061218), MethodImpl(MethodImplOptions.InternalCall)]
        double Get2dDistanceBetweenPoints([In, MarshalAs(UnmanagedType.Struct)] object varFromPoint, [In, MarshalAs(UnmanagedType.Struct)] object varToPoint);

        [DispId(10061221), MethodImpl(MethodImplOptions.InternalCall)]
        double GetBulgeAtPoint([In, MarshalAs(UnmanagedType.Struct)] object varPoint);

        /// <summary>
        /// DispIds here are not in member order (1226 sits between 1221 and 1222); the member's
        /// position in the interface fixes its slot, so reordering these declarations breaks
        /// early-bound calls even though the ids stay the same.
        /// </summary>
        [DispId(10061226), MethodImpl(MethodImplOptions.InternalCall)]
        void SetBulgeAtPoint([In, MarshalAs(UnmanagedType.Struct)] object varPoint, [In] double Bulge);

        [DispId(10061222), MethodImpl(MethodImplOptions.InternalCall)]
        double GetDeflectionAngleAtPoint([In, MarshalAs(UnmanagedType.Struct)] object varPoint);
    }

    [ComImport, Guid("E9320090-0087-4186-8DF9-3D5372B7DC57")]
    public partial interface IAeccPoint3d
    {
        /// <summary>
        /// Each coordinate's getter and setter share one DispId, so a late-bound caller reaches
        /// both through the same id.
        /// </summary>
        double X { [DispId(10051900), MethodImpl(MethodImplOptions.InternalCall)] get; [param: In] [DispId(10051900), MethodImpl(MethodImplOptions.InternalCall)] set; }
        double Y { [DispId(10051901), MethodImpl(MethodImplOptions.InternalCall)] get; [param: In] [DispId(10051901), MethodImpl(MethodImplOptions.InternalCall)] set; }
        double Z { [DispId(10051902), MethodImpl(MethodImplOptions.InternalCall)] get; [param: In] [DispId(10051902), MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Fills all three coordinates through out parameters in one COM call instead of three
        /// separate property reads.
        /// </summary>
        [DispId(10051904), MethodImpl(MethodImplOptions.InternalCall)]
        void GetPoint(out double pdX, out double pdY, out double pdZ);
    }

    [ComImport, Guid("E93202B7-0087-4186-8DF9-3D5372B7DC57")]
    [DefaultMember("Item")]
    public partial interface IAeccPointDescriptionKeySets : IAecObject, IEnumerable
    {
        /// <summary>
        /// Takes the new set's name as a BSTR and returns the created set as an interface pointer.
        /// </summary>
        [DispId(10003952), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        AeccPointDescriptionKeySet Add([In, MarshalAs(UnmanagedType.BStr)] string Name);

        /// <summary>
        /// DispId 0 marks Item as the default member, which matches the DefaultMember attribute
        /// above, so late-bound indexing resolves here; Index is a VARIANT, which leaves the
        /// accepted key types to the server.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        AeccPointDescriptionKeySet Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
    }

    [ComImport, Guid("E93202BB-0087-4186-8DF9-3D5372B7DC57")]
    public partial interface IAeccPointStyle : IAeccStyle
    {
        /// <summary>
        /// Delete keeps the DispId used for deletion on the feature line, and Name is redeclared
        /// with new for the same slot-order reason.
        /// </summary>
        [DispId(1028), MethodImpl(MethodImplOptions.InternalCall)]
        new void Delete();
        new string Name { [DispId(10000101), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(10000101), MethodImpl(MethodImplOptions.InternalCall)] set; }
        AeccMarkerDisplayType MarkerType { [DispId(10002553), MethodImpl(MethodImplOptions.InternalCall)] get; [param: In] [DispId(10002553), MethodImpl(MethodImplOptions.InternalCall)] set; }
        string MarkerSymbolName { [DispId(10002556), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [DispId(10002556), MethodImpl(MethodImplOptions.InternalCall)] set; }
        AeccDisplayStyle MarkerDisplayStyle2d { [DispId(10002562), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        AeccDisplayStyle LabelDisplayStyle2d { [DispId(10002565), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
    }

    /// <summary>
    /// Values start at 1, so default(AeccProfileVerticalCurveType), which is 0, names no member,
    /// and an unset field must not be taken as sag.
    /// </summary>
    [Guid("E932022D-0087-4186-8DF9-3D5372B7DC57")]

    public enum AeccProfileVerticalCurveType
    {
        aeccSag = 1,
        aeccCrest = 2
    }

    [Guid("E932024F-0087-4186-8DF9-3D5372B7DC57")]

    public enum AeccRoundingType
    {
        /// <summary>
        /// These numbers must equal the type library's, because the enum crosses COM as its integer
        /// value.
        /// </summary>
        aeccRoundingNormal = 1,
        aeccRoundingUp = 2,
        aeccRoundingTruncate = 3
    }

    [Guid("E9320250-0087-4186-8DF9-3D5372B7DC57")]

    public enum AeccSignType
    {
        /// <summary>
        /// Numbering starts at 1 here as well, so 0 is not a valid sign style.
        /// </summary>
        aeccSignNegative = 1,
        aeccSignBracketNegative = 2,
        aeccSignAlways = 3
    }

    [Guid("E932023D-0087-4186-8DF9-3D5372B7DC57")]

    public enum AeccSurfaceType
    {
        /// <summary>
        /// The aecck prefix is the type library's own spelling; renaming it would break the
        /// callers that name these members.
        /// </summary>
        aecckGridSurface = 1,
        aecckTinSurface = 2,
        aecckGridVolumeSurface = 3,
        aecckTinVolumeSurface = 4
    }

    [Guid("E932021A-0087-4186-8DF9-3D5372B7DC57")]

    public enum AeccTextAttachmentType
    {
        /// <summary>
        /// Values run row by row over a 3 by 3 grid as row times 3 plus column, so MiddleRight is 1
        /// times 3 plus 2, which gives 5.
        /// </summary>
        aeccAttachTextTopLeft = 0,
        aeccAttachTextTopCenter = 1,
        aeccAttachTextTopRight = 2,
        aeccAttachTextMiddleLeft = 3,
        aeccAttachTextMiddleCenter = 4,
        aeccAttachTextMiddleRight = 5,
        aeccAttachTextBottomLeft = 6,
        aeccAttachTextBottomCenter = 7,
        aeccAttachTextBottomRight = 8
    }

    [Guid("E932052D-0087-4186-8DF9-3D5372B7DC57")]

    public enum AeccUDPClassificationApplyWay
    {
        /// <summary>
        /// Here 0 is a named member, so default(AeccUDPClassificationApplyWay) is ApplyNone rather
        /// than an unnamed value.
        /// </summary>
        aeccUDPClassificationApplyNone = 0,
        aeccUDPClassificationApplyAll = 1,
        aeccUDPClassificationApplyCustom = 2
    }
}
