Partial Public Class TabPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents UcLibBackgroundColor As LMWebCreatorKernelRes9.UCLibColorCombo
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabPanel))
        Me.UcLibBackgroundColor = New LMWebCreatorKernelRes9.UCLibColorCombo
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'UcLibBackgroundColor
        '
        Me.UcLibBackgroundColor.AccessibleDescription = Nothing
        Me.UcLibBackgroundColor.AccessibleName = Nothing
        resources.ApplyResources(Me.UcLibBackgroundColor, "UcLibBackgroundColor")
        Me.UcLibBackgroundColor.BackgroundImage = Nothing
        Me.UcLibBackgroundColor.CheckBoxTrans = False
        Me.UcLibBackgroundColor.ComboOffsetX = 64
        Me.UcLibBackgroundColor.Couleur = "GlobalColor1"
        Me.UcLibBackgroundColor.HideTrans = False
        Me.UcLibBackgroundColor.LabelOffsetX = 0
        Me.UcLibBackgroundColor.MaximumSize = New System.Drawing.Size(1000, 22)
        Me.UcLibBackgroundColor.MinimumSize = New System.Drawing.Size(20, 22)
        Me.UcLibBackgroundColor.Name = "UcLibBackgroundColor"
        Me.UcLibBackgroundColor.NoPalette = False
        Me.ToolTip1.SetToolTip(Me.UcLibBackgroundColor, resources.GetString("UcLibBackgroundColor.ToolTip"))
        Me.UcLibBackgroundColor.TransText = Nothing
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        Me.ImageUtilList.Images.SetKeyName(3, "")
        Me.ImageUtilList.Images.SetKeyName(4, "")
        Me.ImageUtilList.Images.SetKeyName(5, "")
        '
        'TabPanel
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.UcLibBackgroundColor)
        Me.Name = "TabPanel"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)

    End Sub

End Class
