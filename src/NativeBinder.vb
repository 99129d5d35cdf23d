' Reaches three instance methods on a control's runtime type, named by resource strings, through
' reflection. The constructor binds each method once into a typed delegate. MapAlignment,
' MapTextFlags and MapImageLayout then call those delegates directly, with no further reflection
' per call.
Imports System.Reflection

Friend NotInheritable Class NativeBinder

    Private Delegate Function ImageLayoutDelegate(icon As Image, rect As Rectangle, alignment As ContentAlignment) As Rectangle
    Private Delegate Function TextFlagsDelegate(proposedSize As Size) As TextFormatFlags
    Private Delegate Function AlignmentDelegate(textAlign As ContentAlignment) As ContentAlignment

    Private ReadOnly alignmentMapper As AlignmentDelegate
    Private ReadOnly textFlagsMapper As TextFlagsDelegate
    Private ReadOnly imageLayoutMapper As ImageLayoutDelegate

    Public Sub New(control As Control)
        ' Every bind passes True, so only non-public methods are searched. Any lookup or signature
        ' mismatch throws here, during construction.
        Me.alignmentMapper = CType(Me.BindMethod(GetType(AlignmentDelegate), control, ResourceStrings.GetString(1790375134), True), AlignmentDelegate)
        Me.textFlagsMapper = CType(Me.BindMethod(GetType(TextFlagsDelegate), control, ResourceStrings.GetString(1790375156), True), TextFlagsDelegate)
        Me.imageLayoutMapper = CType(Me.BindMethod(GetType(ImageLayoutDelegate), control, ResourceStrings.GetString(1790375144), True), ImageLayoutDelegate)

    End Sub

    Private Function BindMethod(delegateType As Type, target As Object, methodName As String, nonPublic As Boolean) As [Delegate]
        Dim targetType As Type = target.GetType()

        Dim bindFlags As BindingFlags = If(nonPublic, BindingFlags.NonPublic, BindingFlags.Public)

        ' Searches only instance methods of the given visibility. GetMethod throws if the name is
        ' overloaded; it returns Nothing if there is no match, and CreateDelegate then throws.
        Dim mi As MethodInfo = targetType.GetMethod(methodName, BindingFlags.Instance Or bindFlags)
        ' The delegate is closed over target, so calls run against that specific control instance.
        Return [Delegate].CreateDelegate(delegateType, target, mi)

    End Function

    Public Function MapAlignment(textAlign As ContentAlignment) As ContentAlignment
        Return Me.alignmentMapper(textAlign)

    End Function

    Public Function MapTextFlags(proposedSize As Size) As TextFormatFlags
        Return Me.textFlagsMapper(proposedSize)

    End Function

    Public Function MapImageLayout(icon As Image, rect As Rectangle, alignment As ContentAlignment) As Rectangle
        Return Me.imageLayoutMapper(icon, rect, alignment)

    End Function

End Class
