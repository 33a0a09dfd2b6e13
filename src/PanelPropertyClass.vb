''' <summary>
''' Exposes the panel's settings to a property grid. AutoHeight and MinHeight write straight to the
''' kernel object wrapper: each pushes the old value for undo, then asks the kernel to re-place
''' floating boxes. The padding properties only forward to the base class, but mark themselves
''' browsable and group under the options category. OBJPanel.Init builds one instance with its
''' wrapper and itself.
''' </summary>
Public Class PanelPropertyClass
    Inherits LMWebCreatorKernelRes9.ClassBasePropertiesObject
    Private m_panel As OBJPanel = Nothing

    Public Sub New(ByVal objet As LMHypKernelWrp9.CLMObject, ByVal manobjet As KernelManageObject.CLMManageObject)
        SetObjectBase(objet)
        ' The narrowing to OBJPanel is implicit, so any other managed object passed here fails at
        ' runtime.
        m_panel = manobjet
    End Sub

#Region "Standard Options"

    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    <ComponentModel.TypeConverter(GetType(LMWebCreatorKernelRes9.TrueFalseConverter))> _
    Public Property AutoHeight() As Boolean
        Get
            Return m_object.autoheight
        End Get
        Set(ByVal Value As Boolean)
            ' The old value is pushed before the change so that undo can restore it. Any exception
            ' from the assignment or the re-layout is swallowed, and the undo entry stays pushed.
            m_kernel.PushUndoPropertyBoolean(m_object.objectname, "autoheight", m_object.autoheight, True)
            Try
                m_object.autoheight = Value
                m_kernel.PlaceFloatingBoxs()
            Catch
            End Try
        End Set
    End Property


    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    Public Property MinHeight() As String
        Get
            ' Exposed as text while the kernel records it as a long, so conversion happens in both
            ' directions. Text that is not a number fails inside the Try and is silently dropped.
            Return m_object.min_height
        End Get
        Set(ByVal Value As String)
            m_kernel.PushUndoPropertyLong(m_object.objectname, "min_height", m_object.min_height, True)
            Try
                m_object.min_height = Value
                m_kernel.PlaceFloatingBoxs()
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' This and the four side paddings add nothing but attributes; values are stored by the base
    ''' class, and ExportCSSObject reads them through GetPadding.
    ''' </summary>
    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    <ComponentModel.Browsable(True)> _
    Public Overrides Property Padding() As Integer
        Get
            Return MyBase.Padding
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding = value
        End Set
    End Property
    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    <ComponentModel.Browsable(True)> _
    Public Overrides Property Padding_Left() As Integer
        Get
            Return MyBase.Padding_Left
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Left = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    Public Overrides Property Padding_Top() As Integer
        Get
            Return MyBase.Padding_Top
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Top = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    Public Overrides Property Padding_Right() As Integer
        Get
            Return MyBase.Padding_Right
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Right = value
        End Set
    End Property
    <LMWebCreatorKernelRes9.GlobalizedCategoryAttribute("CAT_OPTIONS")> _
    <ComponentModel.Browsable(True)> _
    Public Overrides Property Padding_Bottom() As Integer
        Get
            Return MyBase.Padding_Bottom
        End Get
        Set(ByVal value As Integer)
            MyBase.Padding_Bottom = value
        End Set
    End Property
#End Region

End Class
