' Plain stand-in for the host's resource assembly (LMWebCreatorKernelRes9): the property grid's base and
' attributes, the colour picker and the host's own tabs, with only the members that LMPanel and the
' example host call.
Namespace LMWebCreatorKernelRes9

    ''' <summary>Base of an object's property grid class. The paddings are hidden unless a derived class shows them.</summary>
    Public Class ClassBasePropertiesObject
        Protected m_object As CLMObject
        Protected m_kernel As CLMKernel

        Public Sub SetObjectBase(ByVal obj As CLMObject)
            m_object = obj
            obj.GetKernel(m_kernel)
        End Sub

        ''' <summary>All four sides; reads 0 while they differ.</summary>
        <Browsable(False)>
        Public Overridable Property Padding() As Integer
            Get
                With m_object
                    If .padding_left = .padding_top AndAlso .padding_top = .padding_right AndAlso .padding_right = .padding_bottom Then Return .padding_left
                End With
                Return 0
            End Get
            Set(ByVal value As Integer)
                m_kernel.PushUndoModifyObject(m_object, True)
                With m_object
                    .padding_left = value : .padding_top = value : .padding_right = value : .padding_bottom = value
                End With
                m_kernel.PlaceFloatingBoxs()
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Left() As Integer
            Get
                Return m_object.padding_left
            End Get
            Set(ByVal value As Integer)
                SetPadding("padding_left", m_object.padding_left, value)
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Top() As Integer
            Get
                Return m_object.padding_top
            End Get
            Set(ByVal value As Integer)
                SetPadding("padding_top", m_object.padding_top, value)
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Right() As Integer
            Get
                Return m_object.padding_right
            End Get
            Set(ByVal value As Integer)
                SetPadding("padding_right", m_object.padding_right, value)
            End Set
        End Property

        <Browsable(False)>
        Public Overridable Property Padding_Bottom() As Integer
            Get
                Return m_object.padding_bottom
            End Get
            Set(ByVal value As Integer)
                SetPadding("padding_bottom", m_object.padding_bottom, value)
            End Set
        End Property

        ' Undo first, while the side still holds its old value.
        Private Sub SetPadding(ByVal prop As String, ByRef side As Integer, ByVal value As Integer)
            m_kernel.PushUndoPropertyLong(m_object.objectname, prop, side, True)
            side = value
            m_kernel.PlaceFloatingBoxs()
        End Sub
    End Class

    ''' <summary>A property grid category named by its key.</summary>
    Public Class GlobalizedCategoryAttribute
        Inherits CategoryAttribute
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class TrueFalseConverter
        Inherits BooleanConverter
    End Class

    Public Module VBHelpers
        ''' <summary>Gives the controls the host's look; the stand-in keeps WinForms' own.</summary>
        Public Sub LMInitControls(ByVal controls As Control.ControlCollection, ByVal kernel As CLMKernel)
        End Sub
    End Module

    ''' <summary>The host's colour picker: the kernel's palette names in an editable list, where a colour
    ''' may also be typed as "ARGB:AARRGGBB".</summary>
    Public Class UCLibColorCombo
        Inherits UserControl
        Private WithEvents m_combo As New ComboBox With {.Dock = DockStyle.Fill}
        Private m_last As String
        ''' <summary>Raised once for each colour that the user picks, or types and leaves.</summary>
        Public Event SettingChanged()
        Public Property CheckBoxTrans As Boolean
        Public Property ComboOffsetX As Integer
        Public Property HideTrans As Boolean
        Public Property LabelOffsetX As Integer
        Public Property NoPalette As Boolean
        Public Property TransText As String

        Public Sub New()
            Controls.Add(m_combo)
        End Sub

        Public Sub Init(ByVal kernel As CLMKernel)
            m_combo.Items.AddRange(kernel.Palette.Keys.ToArray())
        End Sub

        Public Property Couleur() As String
            Get
                Return m_combo.Text
            End Get
            Set(ByVal value As String)
                m_last = value
                m_combo.Text = value
            End Set
        End Property

        Private Sub Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_combo.SelectedIndexChanged, m_combo.Validated
            If m_combo.Text = m_last Then Return
            m_last = m_combo.Text
            RaiseEvent SettingChanged()
        End Sub
    End Class

    ''' <summary>The host's own tabs (options, actions, rollover, position, link), which objects reach
    ''' late-bound: it lists what the object gave it.</summary>
    Public Class UCHostTab
        Inherits ListBox

        Public Sub Init(ByVal obj As CLMObject, ByVal name As String, Optional ByVal option1 As Boolean = False, Optional ByVal option2 As Boolean = False, Optional ByVal names() As String = Nothing, Optional ByVal descriptions() As String = Nothing)
            Items.Clear()
            Items.Add(obj.objectname & " " & name)
            If names Is Nothing Then Return
            For i As Integer = 0 To names.Length - 1
                Items.Add(names(i) & ": " & descriptions(i))
            Next
        End Sub

        Public Sub InitTP(ByVal obj As CLMObject, ByVal ParamArray options() As Boolean)
            Init(obj, String.Join(" ", options))
        End Sub
    End Class
End Namespace
