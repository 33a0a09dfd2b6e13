' Example host program: does the web-page designer's part for LMPanel, on the stand-in kernel of stubs/.
' Start: PanelHost PROJECTFILE EXPORTFOLDER (the project file is loaded when it exists).
Public Class HostForm
    Inherits Form

    ''' <summary>
    ''' The language keeps its hyphen: the tests show that with a bare "fr" the panel's
    ''' ShowTabElement throws IndexOutOfRangeException.
    ''' </summary>
    Private ReadOnly m_kernel As New CLMKernel("fr-FR")
    ' The page itself: the panels at the top of the page are its children.
    Private ReadOnly m_root As New CLMObject(m_kernel, "", Nothing, Nothing) With {.IsCanBeParent = True, .w = 2000, .h = 2000}
    ''' <summary>
    ''' Save and Open both use m_project. Export writes index.html into m_exportFolder, creating
    ''' that folder if needed.
    ''' </summary>
    Private ReadOnly m_project, m_exportFolder As String
    Private ReadOnly m_page As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.LightGray}
    ''' <summary>
    ''' Add only appends, and every new panel's parent is either m_root or a panel already in the
    ''' list. Parents therefore always precede their children, and Open depends on that order. The
    ''' list order is also the drawing order, the save order and the CSS z-index.
    ''' </summary>
    Private ReadOnly m_list As New ListBox With {.Dock = DockStyle.Left, .Width = 150, .DisplayMember = "ObjectName"}
    Private ReadOnly m_tabs As New TabControl With {.Dock = DockStyle.Top, .Height = 220}
    Private ReadOnly m_grid As New PropertyGrid With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Changed fills this list with the kernel's undo lines, oldest first.
    ''' </summary>
    Private ReadOnly m_undo As New ListBox With {.Dock = DockStyle.Bottom, .Height = 90}

    <STAThread>
    Shared Sub Main(ByVal args() As String)
        Application.Run(New HostForm(args(0), args(1)))
    End Sub

    Sub New(ByVal project As String, ByVal exportFolder As String)
        m_project = project : m_exportFolder = exportFolder
        Text = "PanelHost - " & project
        Size = New Size(1280, 800)
        ' The picker lists these names in this order. In the tests, index 1 selects GlobalColor2.
        m_kernel.Palette.Add("GlobalColor1", "ARGB:FF3366CC")
        m_kernel.Palette.Add("GlobalColor2", "ARGB:80FF8800")
        m_kernel.Palette.Add("GlobalColor3", "ARGB:00FFFFFF")
        For Each name As String In {"Panel", "Options", "Actions", "Rollover", "Position", "Link"}
            m_tabs.TabPages.Add(name)
        Next

        ' The toolbox button: a panel's thumbnail and its preset name.
        Dim sample As New OBJPanel()
        ' This panel wraps an object that is never added to m_root. It serves only for the toolbox
        ' button's thumbnail and text.
        sample.Init(New CLMObject(m_kernel, "", Nothing, Nothing))
        Dim thumb As New Bitmap(24, 24)
        sample.DrawThumbnail(Graphics.FromImage(thumb), 24, 24)
        Dim tool As New Button With {.Text = sample.GetPresetName(), .Image = thumb, .TextImageRelation = TextImageRelation.ImageBeforeText, .AutoSize = True}
        ' The new panel goes inside the selected panel. Add then makes it the selection.
        AddHandler tool.Click, Sub() Add(NewPanel(Selected.m_objectwrp, ""))
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 40}
        bar.Controls.Add(tool)
        For Each b As KeyValuePair(Of String, Action) In New Dictionary(Of String, Action) From {
                {"&Duplicate", Sub() Duplicate()}, {"&Save", Sub() Save()}, {"&Export", Sub() Export()}}
            Dim button As New Button With {.Text = b.Key, .Height = 30}
            ' In VB each For Each pass gets its own b, so each button invokes its own action.
            AddHandler button.Click, Sub() b.Value.Invoke()
            bar.Controls.Add(button)
        Next
        Dim side As New Panel With {.Dock = DockStyle.Right, .Width = 380}
        side.Controls.AddRange({m_grid, m_tabs})
        ' WinForms docks controls in reverse order of addition. So bar takes the whole top first,
        ' then m_undo the bottom, m_list the left and side the right, and m_page fills what is
        ' left. Inside side, m_tabs docks on top before m_grid fills the rest.
        Controls.AddRange({m_page, side, m_list, m_undo, bar})

        AddHandler m_page.Paint, AddressOf PaintPage
        AddHandler m_list.SelectedIndexChanged, AddressOf ShowSelected
        ' Both the kernel's ReflectPropertyChange and grid edits lead to a redraw and an undo-list
        ' refresh.
        AddHandler m_kernel.PropertyChanged, Sub(name) Changed()
        AddHandler m_grid.PropertyValueChanged, Sub() Changed()

        ' A project that does not exist yet starts as a page holding one top-level panel. Add
        ' selects it, which runs ShowSelected.
        If IO.File.Exists(project) Then
            Open()
        Else
            Add(NewPanel(m_root, ""))
        End If
    End Sub

    Private ReadOnly Property Selected() As OBJPanel
        Get
            ' SelectedItem is an Object, converted late-bound. It is Nothing when no item is
            ' selected.
            Return m_list.SelectedItem
        End Get
    End Property

    Private Function PanelOf(ByVal obj As CLMObject) As OBJPanel
        ' Matches the kernel object by reference. It returns Nothing for m_root or for any object
        ' outside the list.
        Return m_list.Items.Cast(Of OBJPanel).FirstOrDefault(Function(p) p.m_objectwrp Is obj)
    End Function

    ' A new panel inside parent, placed after its brothers and sized by GetDefaultWH within the parent.
    Private Function NewPanel(ByVal parent As CLMObject, ByVal name As String) As OBJPanel
        ' With two panels listed, the default name is "Panel3".
        If name = "" Then name = "Panel" & (m_list.Items.Count + 1)
        Dim obj As New CLMObject(m_kernel, name, {"OnClick", "OnMouseOver"}, {"Click on the panel", "Mouse over the panel"})
        Dim panel As New OBJPanel()
        panel.Init(obj)
        ' The child is added before positioning so that ChildCount includes it. AddChild throws if
        ' the parent cannot hold children.
        parent.AddChild(obj)
        ' GetDefaultWH writes straight into obj.w and obj.h through ByRef; the tests give 480 by
        ' 480.
        panel.GetDefaultWH(obj.w, obj.h)
        ' Siblings step down the diagonal: the first child sits at 10,10, the second at 30,30 and
        ' the third at 50,50.
        obj.x = 20 * parent.ChildCount - 10 : obj.y = obj.x
        ' The size is kept 10 pixels inside the parent but never below 20. Example: a second child
        ' (x 30) in a 480-wide panel gets min(480, 480-30-10) = 440.
        obj.w = Math.Max(Math.Min(obj.w, parent.w - obj.x - 10), 20)
        obj.h = Math.Max(Math.Min(obj.h, parent.h - obj.y - 10), 20)
        Return panel
    End Function

    Private Sub Add(ByVal panel As OBJPanel)
        m_list.Items.Add(panel)
        ' Changing the selection raises SelectedIndexChanged, so ShowSelected rebuilds the tabs
        ' and the grid.
        m_list.SelectedItem = panel
    End Sub

    Private Sub Duplicate()
        ' The copy is a sibling of the selection with its own name and place. CopyFrom then takes
        ' over the selection's settings, such as its colour.
        Dim copy As OBJPanel = NewPanel(Selected.m_objectwrp.Parent, "")
        copy.CopyFrom(Selected)
        Add(copy)
    End Sub

    ''' <summary>
    ''' Coordinates are relative to the parent, so this sums offsets up to m_root. A panel at 10,10
    ''' inside a panel at 10,10 draws at 20,20.
    ''' </summary>
    Private Function Origin(ByVal obj As CLMObject) As Point
        If obj Is m_root Then Return Point.Empty
        Dim parent As Point = Origin(obj.Parent)
        Return New Point(parent.X + obj.x, parent.Y + obj.y)
    End Function

    ' Parents come before their children in the list, so children are drawn over them.
    Private Sub PaintPage(ByVal sender As Object, ByVal e As PaintEventArgs)
        For Each panel As OBJPanel In m_list.Items
            Dim obj As CLMObject = panel.m_objectwrp
            Dim at As Point = Origin(obj)
            panel.Draw(e.Graphics, at.X, at.Y, obj.w, obj.h)
            ' The red outline lies one pixel outside the panel.
            If panel Is Selected Then e.Graphics.DrawRectangle(Pens.Red, at.X - 1, at.Y - 1, obj.w + 1, obj.h + 1)
        Next
    End Sub

    Private Sub Changed()
        m_page.Invalidate()
        m_undo.Items.Clear()
        m_undo.Items.AddRange(m_kernel.Undo.ToArray())
    End Sub

    Private Function HostTab(ByVal index As Integer) As UCHostTab
        ' The tab starts hidden. The panel's SetTab methods show it, and the host shows the link
        ' tab itself.
        Dim tab As New UCHostTab With {.Dock = DockStyle.Fill, .Visible = False}
        m_tabs.TabPages(index).Controls.Add(tab)
        Return tab
    End Function

    Private Sub ShowSelected(ByVal sender As Object, ByVal e As EventArgs)
        For Each page As TabPage In m_tabs.TabPages
            ' The list is copied first because Dispose removes each control from the collection
            ' being iterated.
            For Each control As Control In page.Controls.Cast(Of Control).ToList()
                control.Dispose()
            Next
        Next
        ' Tab indices follow the names added in the constructor: 0 Panel, 1 Options, 2 Actions, 3
        ' Rollover, 4 Position and 5 Link.
        Selected.ShowTabElement(m_tabs.TabPages(0))
        Selected.SetTabOptions(HostTab(1))
        Selected.SetTabActions(HostTab(2))
        Selected.SetTabRollOver(HostTab(3))
        Selected.SetTabPosition(HostTab(4))
        ' GetTabLink hands back the tab it was given, and the host fills and shows it.
        Dim link As UCHostTab = Selected.GetTabLink(HostTab(5))
        link.Init(Selected.m_objectwrp, "Link")
        link.Visible = True
        m_grid.SelectedObject = Selected.GetPropertyClass()
        Changed()
    End Sub

    ' For each panel: its marker tag, its name, its parent's name, then what the panel saves.
    Private Sub Save()
        ' The file opens for writing, replacing any earlier project.
        Dim fio As New KernFileIO.KernFileIO(m_project, True)
        For Each panel As OBJPanel In m_list.Items
            fio.WriteString(panel.SetPageMarkerTag())
            fio.WriteString(panel.ObjectName)
            ' A top-level panel saves m_root's empty name. No panel has an empty name, so Open
            ' falls back to m_root.
            fio.WriteString(panel.m_objectwrp.Parent.objectname)
            panel.Save(fio)
        Next
        fio.Close()
        Text = "PanelHost - saved " & m_project
    End Sub

    Private Sub Open()
        Dim fio As New KernFileIO.KernFileIO(m_project, False)
        ' The marker comes from a fresh panel; the tests give "Panel {".
        Dim marker As String = New OBJPanel().SetPageMarkerTag()
        Dim tag As String = "", name As String = "", parent As String = ""
        ' AndAlso stops at the end of the file or at the first line that is not the marker. Name
        ' and parent are read only after a marker matches.
        While fio.LoadStringW(tag) AndAlso tag = marker AndAlso fio.LoadStringW(name) AndAlso fio.LoadStringW(parent)
            ' Only panels loaded so far are searched, which works because Save wrote parents
            ' before children.
            Dim parentPanel As OBJPanel = m_list.Items.Cast(Of OBJPanel).FirstOrDefault(Function(p) p.ObjectName = parent)
            Dim panel As OBJPanel = NewPanel(If(parentPanel?.m_objectwrp, m_root), name)
            panel.Load(fio)
            Add(panel)
        End While
        fio.Close()
    End Sub

    ' index.html: the CSS of each panel, the layout with the children inside their parents, then the script.
    Private Sub Export()
        IO.Directory.CreateDirectory(m_exportFolder)
        Dim fio As New KernFileIO.KernFileIO(IO.Path.Combine(m_exportFolder, "index.html"), True)
        fio.WriteString("<html><head><style>")
        For Each panel As OBJPanel In m_list.Items
            Dim o As CLMObject = panel.m_objectwrp
            ' Each rule places the panel relative to its parent. The z-index is the list position
            ' plus one, so later panels stack over earlier ones.
            Dim rule As String = "#" & o.objectname & " {position:absolute;left:" & o.x & "px;top:" & o.y & "px;width:" & o.w & "px;height:" & o.h & "px;}"
            panel.ExportCSSObject(fio, rule, "", o.objectname, m_list.Items.IndexOf(panel) + 1, True, o.x, o.y, o.w, o.h)
        Next
        fio.WriteString("</style></head><body>")
        ExportLayout(fio, m_root)
        ' Each panel's ExportToDHTML appends its div to LMObjects through LMDiv.
        fio.WriteString("<script>var LMObjects = [], objindex = 0; function LMDiv(id) { return document.getElementById(id); }")
        For Each panel As OBJPanel In m_list.Items
            panel.ExportToDHTML(fio, panel.ObjectName, "'" & panel.ObjectName & "'")
        Next
        fio.WriteString("</script></body></html>")
        fio.Close()
        Text = "PanelHost - exported " & m_exportFolder
    End Sub

    ''' <summary>
    ''' Depth first: Pre opens a panel's div, its children are written inside it, and Next closes
    ''' it.
    ''' </summary>
    Private Sub ExportLayout(ByVal fio As KernFileIO.KernFileIO, ByVal parent As CLMObject)
        For Each obj As CLMObject In parent.Children
            Dim panel As OBJPanel = PanelOf(obj), tab As Integer = 0
            ' tab passes by reference from Pre to Next, so both see the same value.
            panel.ExportHTMLLayoutObjectPre(fio, "", "", "", obj.objectname, tab)
            ExportLayout(fio, obj)
            panel.ExportHTMLLayoutObjectNext(fio, "", tab)
        Next
    End Sub
End Class
