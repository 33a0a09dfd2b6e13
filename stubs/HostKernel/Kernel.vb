' Plain stand-in for the host's kernel assemblies (LMHypKernelWrp9, KernelManageObject, KernFileIO):
' only the members that LMPanel and the example host call.
Namespace LMHypKernelWrp9

    Public Class CLMKernel
        ''' <summary>The palette's colour names and their "ARGB:AARRGGBB" values.</summary>
        Public ReadOnly Palette As New Dictionary(Of String, String)
        ''' <summary>One line for each undo entry, oldest first.</summary>
        Public ReadOnly Undo As New List(Of String)
        ''' <summary>Raised by ReflectPropertyChange: the host redraws.</summary>
        Public Event PropertyChanged(ByVal objectname As String)
        Private ReadOnly m_language As String

        Public Sub New(ByVal language As String)
            m_language = language
        End Sub

        Public Sub GetAppliactionLanguage(ByRef language As String)
            language = m_language
        End Sub

        ''' <summary>colour is "ARGB:AARRGGBB" or a palette name; alpha comes back from 0 to 1. An unknown
        ''' colour gives transparent black and defaultIndex.</summary>
        Public Sub FindColorInPalette(ByVal colour As String, ByRef alpha As Double, ByRef red As Integer, ByRef green As Integer, ByRef blue As Integer, ByRef index As Integer, ByVal defaultIndex As Integer)
            index = Palette.Keys.ToList().IndexOf(colour)
            If index >= 0 Then colour = Palette(colour) Else index = defaultIndex
            Dim argb As Integer = 0
            If colour.StartsWith("ARGB:") Then Integer.TryParse(colour.Substring(5), Globalization.NumberStyles.HexNumber, Nothing, argb)
            Dim c As Color = Color.FromArgb(argb)
            alpha = c.A / 255
            red = c.R : green = c.G : blue = c.B
        End Sub

        Public Sub PushUndoPropertyBoolean(ByVal objectname As String, ByVal prop As String, ByVal old As Boolean, ByVal newStep As Boolean)
            Undo.Add(objectname & "." & prop & "=" & old)
        End Sub

        Public Sub PushUndoPropertyLong(ByVal objectname As String, ByVal prop As String, ByVal old As Long, ByVal newStep As Boolean)
            Undo.Add(objectname & "." & prop & "=" & old)
        End Sub

        Public Sub PushUndoModifyObject(ByVal obj As CLMObject, ByVal newStep As Boolean)
            Undo.Add(obj.objectname & " modified")
        End Sub

        ''' <summary>The host lays out floating boxes here; the stand-in has none.</summary>
        Public Sub PlaceFloatingBoxs()
        End Sub

        Public Sub ReflectPropertyChange(ByVal objectname As String)
            RaiseEvent PropertyChanged(objectname)
        End Sub
    End Class

    ''' <summary>An object of the page, as the kernel holds it; x and y are taken from its parent.</summary>
    Public Class CLMObject
        Public objectname As String
        Public x, y, w, h, floating, display, min_height As Integer
        Public autoheight, IsCanBeParent As Boolean
        Public padding_left, padding_top, padding_right, padding_bottom As Integer
        Public Parent As CLMObject
        Public ReadOnly Children As New List(Of CLMObject)
        Private ReadOnly m_kernel As CLMKernel
        Private ReadOnly m_events(), m_descriptions() As String

        Public Sub New(ByVal kernel As CLMKernel, ByVal name As String, ByVal events() As String, ByVal descriptions() As String)
            m_kernel = kernel : objectname = name
            m_events = events : m_descriptions = descriptions
        End Sub

        Public ReadOnly Property ChildCount() As Integer
            Get
                Return Children.Count
            End Get
        End Property

        Public Sub AddChild(ByVal child As CLMObject)
            If Not IsCanBeParent Then Throw New InvalidOperationException(objectname & " cannot hold children")
            Children.Add(child)
            child.Parent = Me
        End Sub

        Public Sub GetKernel(ByRef kernel As CLMKernel)
            kernel = m_kernel
        End Sub

        Public Sub GetEventsName(ByRef names() As String)
            names = m_events
        End Sub

        Public Sub GetEventsDescription(ByRef descriptions() As String)
            descriptions = m_descriptions
        End Sub
    End Class
End Namespace

Namespace KernFileIO
    ''' <summary>A project or export file that the host opens for writing or for reading, one string a line.</summary>
    Public Class KernFileIO
        Private ReadOnly m_writer As IO.StreamWriter
        Private ReadOnly m_reader As IO.StreamReader

        Public Sub New(ByVal path As String, ByVal forWriting As Boolean)
            If forWriting Then m_writer = New IO.StreamWriter(path) Else m_reader = New IO.StreamReader(path)
        End Sub

        Public Sub WriteString(ByVal s As String)
            m_writer.WriteLine(s)
        End Sub

        ''' <summary>Reads the next line into s; False at the end of the file, where s is left as it is.</summary>
        Public Function LoadStringW(ByRef s As String) As Boolean
            Dim line As String = m_reader.ReadLine()
            If line Is Nothing Then Return False
            s = line
            Return True
        End Function

        Public Sub Close()
            If m_writer IsNot Nothing Then m_writer.Close() Else m_reader.Close()
        End Sub
    End Class
End Namespace

Namespace KernelManageObject
    ''' <summary>Base of the objects that the host inits, draws, saves and exports.</summary>
    Public MustInherit Class CLMManageObject
        Public m_privateobjectwrp As CLMObject
        Public SupportsApparition As Boolean

        Public MustOverride Sub Init(ByVal objet As Object)
        Public MustOverride ReadOnly Property ObjectName() As String
        Public MustOverride Sub OnActivated()
        Public MustOverride Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Public MustOverride Function SetPageMarkerTag() As String
        Public MustOverride Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Public MustOverride Sub Draw(ByVal graf As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Public MustOverride Sub DrawThumbnail(ByVal graf As Graphics, ByVal w As Integer, ByVal h As Integer)
        Public MustOverride Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        Public MustOverride Function ExportHTMLLayoutObjectNext(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameEnd As String, ByRef tab As Integer) As Boolean
        Public MustOverride Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Public MustOverride Function GetPresetName() As String
        Public MustOverride Sub ReGenerate()
        Public MustOverride Function GetPropertyClass() As Object
        Public MustOverride Sub CopyFrom(ByVal obj As CLMManageObject)
        Public MustOverride Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        Public MustOverride Sub ShowTabElement(ByVal tab As TabPage)
        Public MustOverride Sub SetTabOptions(ByVal tab As Object)
        Public MustOverride Sub SetTabActions(ByVal tab As Object)
        Public MustOverride Sub SetTabRollOver(ByVal tab As Object)
        Public MustOverride Sub SetTabPosition(ByVal tab As Object)
        Public MustOverride Function GetTabLink(ByVal tab As Object) As Object

        ''' <summary>Writes the object's CSS rule.</summary>
        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            fio.WriteString(strCSSObj)
            Return True
        End Function

        ''' <summary>The object's paddings in the order left, top, right, bottom.</summary>
        Public Sub GetPadding(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer)
            With m_privateobjectwrp
                left = .padding_left : top = .padding_top : right = .padding_right : bottom = .padding_bottom
            End With
        End Sub

        ''' <summary>"padding:Tpx Rpx Bpx Lpx;", or "" when all four are 0.</summary>
        Public Function GetPaddingCSSString() As String
            With m_privateobjectwrp
                If .padding_left = 0 AndAlso .padding_top = 0 AndAlso .padding_right = 0 AndAlso .padding_bottom = 0 Then Return ""
                Return "padding:" & .padding_top & "px " & .padding_right & "px " & .padding_bottom & "px " & .padding_left & "px;"
            End With
        End Function
    End Class
End Namespace
