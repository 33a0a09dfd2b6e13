' Defines a panel object for a web page editor. It keeps one background colour string, saves and
' loads it through the kernel file stream, paints it in the editor, and exports it as HTML, CSS
' and a script line. Init must run first, because it stores the object wrapper, fetches the kernel
' and builds the property class that the other members rely on. Draw and ExportCSSObject both send
' the colour through the kernel palette lookup to get an alpha fraction and RGB values. When the
' panel has children, the HTML and CSS exports put the colour on a separate "Alpha" layer, because
' CSS opacity on the outer element would also fade the children.
Imports LMWebCreatorKernelRes9
Imports KernFileIO

Public Class OBJPanel
    Inherits KernelManageObject.CLMManageObject

    ''' <summary>
    ''' Set by Init through GetKernel. Draw and ExportCSSObject call its palette lookup, so neither
    ''' works before Init.
    ''' </summary>
    Private m_kernel As LMHypKernelWrp9.CLMKernel
    Public m_netcomclass As PanelPropertyClass

    ' les paramètres de base
    Public m_BackgroundColor As String = "ARGB:00FFFFFF"

    Dim m_ResMan As System.Resources.ResourceManager
    Sub New()
        m_ResMan = New Resources.ResourceManager("LMPanel.strings", Me.GetType.Assembly)
    End Sub

    Public Overrides Sub Init(ByVal objet As Object)
        ' The m_objectwrp property reads this field, so this assignment must come before GetKernel
        ' and before the property class is built.
        Me.m_privateobjectwrp = objet

        Me.m_objectwrp.GetKernel(Me.m_kernel)

        ' Create NetClass
        m_netcomclass = New PanelPropertyClass(Me.m_objectwrp, Me)

        ' optional stuff
        Me.m_objectwrp.floating = 0 'pas bcp servi ici. 0=peut etre affecté par parent , 1= absolute non affecté par parent
        Me.m_objectwrp.display = 1
        Me.m_objectwrp.autoheight = False
        ' This matches the 480 height that GetDefaultWH gives a new panel.
        Me.m_objectwrp.min_height = 480

        Me.m_objectwrp.IsCanBeParent = True ' absolutely required when using Generic in order to autorise child objects

        Me.SupportsApparition = True 'false par défaut
    End Sub

    Overrides ReadOnly Property ObjectName() As String
        Get
            ' Returns an empty string when Init has not yet run.
            If m_objectwrp Is Nothing Then Return ""
            Return m_objectwrp.objectname
        End Get
    End Property

    Public ReadOnly Property m_objectwrp() As LMHypKernelWrp9.CLMObject
        Get
            Return Me.m_privateobjectwrp
        End Get
    End Property

    Public Overrides Sub OnActivated()

    End Sub

    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        ' Always reports success, whatever the stream held.
        fio.LoadStringW(m_BackgroundColor)
        Return True
    End Function

    'balise spécifique
    Public Overrides Function SetPageMarkerTag() As String
        Return "Panel {"
    End Function

    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        fio.WriteString(m_BackgroundColor)
        Return True
    End Function

    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        Dim alphaRatio As Double
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        Dim dummy As Integer
        Dim alpha As Integer

        ' impose un calcul de l'alpha chanel pour forcer l'encodage correct de l'alpha
        m_kernel.FindColorInPalette(m_BackgroundColor, alphaRatio, red, green, blue, dummy, -1)
        alpha = CInt(alphaRatio * 255)

        ' A fully transparent panel fills nothing. Instead it draws four nested dashed frames, two
        ' black and two white, each inset one pixel further, so its bounds show on both light and
        ' dark pages. The widths are reduced by 1, 3, 5 and 7 because DrawRectangle covers width
        ' plus one pixel.
        If alpha = 0 Then ' on dessine en transparence
            ' cadre pointillé
            Dim dotpen As New Pen(Color.Black, 1)
            dotpen.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(dotpen, xi, yi, wi - 1, hi - 1)
            dotpen.Dispose()
            ' cadre pointillé contraste
            dotpen = New Pen(Color.Black, 1)
            dotpen.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(dotpen, xi + 1, yi + 1, wi - 3, hi - 3)
            dotpen.Dispose()
            ' cadre pointillé contraste
            dotpen = New Pen(Color.White, 1)
            dotpen.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(dotpen, xi + 2, yi + 2, wi - 5, hi - 5)
            dotpen.Dispose()
            ' cadre pointillé contraste
            dotpen = New Pen(Color.White, 1)
            dotpen.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(dotpen, xi + 3, yi + 3, wi - 7, hi - 7)
            dotpen.Dispose()
        Else
            ' Any non-zero alpha fills the whole rectangle with the colour, including its
            ' translucency.
            Using brush As New SolidBrush(Color.FromArgb(alpha, red, green, blue))
                graf.FillRectangle(brush, xi, yi, wi, hi)
            End Using
        End If
    End Sub
    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        ' The thumbnail is simply the normal drawing at the origin, sized to the thumbnail.
        Draw(graf, 0, 0, wi, hi)
    End Sub

    ' Export the object to CSS stylesheet
    Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        ' Uses the object's own size instead of the w and h parameters, because the text being
        ' searched was built from these values.
        Dim w2 As Integer = m_objectwrp.w
        Dim h2 As Integer = m_objectwrp.h


        Dim p_left, p_top, p_right, p_bottom As Integer

        p_left = 0 : p_top = 0 : p_right = 0 : p_bottom = 0
        GetPadding(p_left, p_top, p_right, p_bottom)

        Dim padding_w As Integer = (p_left + p_right)
        Dim padding_h As Integer = (p_top + p_bottom)

        If padding_w > 0 Then
            ' Padding is added by CSS outside the content box, so it is subtracted here. For
            ' example, w2=300 with 10 left and 10 right padding turns "width:300" into
            ' "width:280". If the exact text is not found, nothing changes.
            strCSSObj = strCSSObj.Replace("width:" & w2, "width:" & (w2 - padding_w))
        End If
        ' With auto height, the height is left as it is.
        If padding_h > 0 And Not (m_objectwrp.autoheight) Then
            strCSSObj = strCSSObj.Replace("height:" & h2, "height:" & (h2 - padding_h))
        End If

        Dim alphaRatio As Double

        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        Dim dummy As Integer

        ' impose un calcul de l'alpha chanel pour forcer l'encodage correct de l'alpha
        m_kernel.FindColorInPalette(m_BackgroundColor, alphaRatio, red, green, blue, dummy, -1)
        Dim opacity As Integer

        ' alphaRatio holds the alpha as a fraction from 0 to 1. With alphaRatio=0.5 the output is
        ' "opacity:0.5;filter:alpha(opacity=50);background-color:#" plus the hex colour.
        opacity = CInt(alphaRatio * 100)
        ' The decimal comma is replaced for locales that format 0.5 as "0,5". Each component is
        ' padded to two hex digits, so red=10 becomes "0A".
        Dim strColor As String = "opacity:" & Replace(Format(alphaRatio, "0.##"), ",", ".") & ";filter:alpha(opacity=" & opacity & ");background-color:#" & Right("00" & Hex(red), 2) & Right("00" & Hex(green), 2) & Right("00" & Hex(blue), 2) & ";"

        ' Opacity 0 emits no colour at all. Opacity 100 emits a plain background-color without the
        ' opacity rules.
        If opacity = 0 Then strColor = ""
        If opacity = 100 Then strColor = "background-color:#" & Right("00" & Hex(red), 2) & Right("00" & Hex(green), 2) & Right("00" & Hex(blue), 2) & ";"

        ' CSS is written only when no frame string is given; otherwise the method writes nothing
        ' and still returns True. Replace adds the padding before every closing brace in the
        ' string.
        If strCSSFrame.Length = 0 Then ' export direct CSS
            strCSSObj = strCSSObj.Replace("}", GetPaddingCSSString() & "}")
            ' export via
            If m_objectwrp.ChildCount = 0 Then
                ' With no children, the colour goes on the element itself, since there is nothing
                ' inside for the opacity to fade.
                strCSSObj = strCSSObj.Replace("}", strColor & "}")
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
            Else
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
                ' These rules target the two inner divs written by ExportHTMLLayoutObjectPre, so
                ' the ids must stay in step.
                fio.WriteString("#" & userid & "Alpha {position:absolute;left:0px;top:0px;width:100%;height:100%;" & strColor & "}")
                fio.WriteString("#" & userid & "NoAlpha {position:relative;}")
            End If
        End If
        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        ' Pairs with ExportHTMLLayoutObjectNext. With no children the div is closed at once;
        ' otherwise it stays open until Next closes it. ChildCount must not change between the two
        ' calls, or the tags will be unbalanced.
        If m_objectwrp.ChildCount = 0 Then
            fio.WriteString("<div id='" & userid & "'></div>")
        Else
            fio.WriteString("<div id='" & userid & "'>")
            fio.WriteString("   <div id='" & userid & "Alpha'></div>")
            fio.WriteString("   <div id='" & userid & "NoAlpha'></div>")
        End If

        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectNext(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameEnd As String, ByRef tab As Integer) As Boolean
        If m_objectwrp.ChildCount = 0 Then Return True
        fio.WriteString("</div>")
        Return True
    End Function
    Public Overloads Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
        Return True
    End Function

    ' Nom du preset dans la tool box
    Public Overrides Function GetPresetName() As String
        Return "Panel"
    End Function

    Public Overrides Sub ReGenerate()
    End Sub

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
        ' Copies only the colour. DirectCast throws if obj is not an OBJPanel.
        m_BackgroundColor = DirectCast(obj, OBJPanel).m_BackgroundColor
    End Sub
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        w = 480
        h = 480
    End Sub


    ' show current data and state in the options tab window during onactivatetab of this object
    ' remember this is executed every time object is selected, so don't do any long stuff here.
    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        ' Runs on every selection, so a new TabPanel is built and added each time. It is
        ' initialised only after being added to the tab.
        Dim newtab As TabPanel = New TabPanel(Me, Me.m_objectwrp)
        newtab.BackColor = Color.FromKnownColor(KnownColor.Control)
        newtab.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        tab.Controls.Add(newtab)

        newtab.Init()
    End Sub
    Public Overrides Sub SetTabOptions(ByVal tab)
        tab.Init(Me.m_objectwrp, "Panel")
        tab.Visible = True
    End Sub
    Public Overrides Sub SetTabActions(ByVal tab)

        Dim onames(), odesc() As String
        ' Both arrays are filled by the wrapper and passed to the actions tab as they are.
        Me.m_objectwrp.GetEventsName(onames)
        Me.m_objectwrp.GetEventsDescription(odesc)

        tab.Init(Me.m_objectwrp, "", True, True, onames, odesc)
        tab.Visible = True
    End Sub

    Public Overrides Sub SetTabRollOver(ByVal tab)
        tab.Init(Me.m_objectwrp, "") ' to set objectname and load options
        tab.Visible = True
    End Sub

    Public Overrides Function GetTabLink(ByVal tab) As Object
        Return tab
    End Function

    Public Overrides Sub SetTabPosition(ByVal tab)
        tab.InitTP(Me.m_objectwrp, True, True, True, True, True, True, True, True, True)
        tab.Visible = True
    End Sub

End Class
