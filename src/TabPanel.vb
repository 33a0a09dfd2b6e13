' Edits a panel object's background colour through a colour control. The constructor gets the
' kernel and application language; Init then loads the panel's colour into the control once, and
' each later change from the control pushes an undo entry, writes the colour back to the panel and
' reports the change by object name.
Imports LMHypKernelWrp9

Partial Public Class TabPanel

    Public m_objwrp As CLMObject
    Public m_panel As OBJPanel
    Public m_kernel As CLMKernel
    Public lang As String
    Public slang As String

    Private m_blnInitDone As Boolean = False

    Public Sub New(ByVal objmanage As OBJPanel, ByVal obj As CLMObject)
        m_panel = objmanage
        m_objwrp = obj

        Dim langParts() As String
        Dim appLanguage As String
        m_objwrp.GetKernel(m_kernel)
        m_kernel.GetAppliactionLanguage(appLanguage)
        ' The language needs a hyphen: "fr-FR" gives lang "fr" and slang "FR"; without one,
        ' langParts(1) is out of range.
        langParts = appLanguage.Split("-"c)
        lang = langParts(0)
        slang = langParts(1)

        '  Appel requis par le Concepteur Windows Form.
        InitializeComponent()

        'Valable partout
        LMWebCreatorKernelRes9.VBHelpers.LMInitControls(Me.Controls, m_kernel)
    End Sub

    Public Sub Init()
        ' Later calls do nothing, so the control is loaded only once.
        If m_blnInitDone Then Exit Sub

        UcLibBackgroundColor.Init(m_kernel)
        FillPanelTab()

        m_blnInitDone = True
    End Sub

    Private Sub FillPanelTab()
        UcLibBackgroundColor.Couleur = m_panel.m_BackgroundColor
    End Sub

    Private Sub UcLibBackgroundColor_SettingChanged() Handles UcLibBackgroundColor.SettingChanged
        ' The flag is still False while FillPanelTab sets Couleur, so any SettingChanged raised
        ' during loading makes no undo entry or change report.
        If Not m_blnInitDone Then
            Exit Sub
        End If

        ' The undo entry is pushed before the panel field is overwritten.
        m_kernel.PushUndoModifyObject(m_objwrp, False)

        m_panel.m_BackgroundColor = UcLibBackgroundColor.Couleur

        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

End Class
