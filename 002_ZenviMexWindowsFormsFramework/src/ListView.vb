' Saves and restores a ListView's display options and column layout as XML, in a file named after
' the control in the all-users application data folder. Save copies each column's width, text,
' alignment and display position into a ListViewControl and writes it through the project's
' XmlSerializer. Load reads that back, clears the existing columns and rebuilds them. Setup
' applies a fixed details-view configuration that includes HideSelection and MultiSelect, so it
' must run before Load for the saved values of those two options to win.
Imports System.IO
Imports System.Windows.Forms

Public Class ListView

    <Serializable()> _
    Public Class ListViewControl
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Columns are kept in collection order; their on-screen order is held separately in each
        ''' DisplayIndex.
        ''' </summary>
        Public Property ListViewColumns() As New List(Of ListViewControlColumns)
        Public Property HideSelection() As Boolean = True
        Public Property CheckBoxes() As Boolean = False
        Public Property MultiSelect() As Boolean = False
        Public Property GridLines() As Boolean = False
    End Class

    <Serializable()> _
    Public Class ListViewControlColumns
        Public Sub New()
        End Sub
        Public Sub New(ByVal width As Integer, ByVal title As String)
            Me.Width = width
            Me.Title = title
        End Sub

        Public Sub New(ByVal width As Integer, ByVal title As String, ByVal alignment As HorizontalAlignment)
            Me.Width = width
            Me.Title = title
            Me.TextAlign = alignment
        End Sub

        Public Sub New(ByVal width As Integer, ByVal title As String, ByVal alignment As HorizontalAlignment, ByVal displayIndex As Integer)
            Me.Width = width
            Me.Title = title
            Me.TextAlign = alignment
            Me.DisplayIndex = displayIndex
        End Sub

        Public Property Title() As String = ""
        ''' <summary>
        ''' A width of -1 makes a WinForms column size itself to its widest item when the width is
        ''' applied.
        ''' </summary>
        Public Property Width() As Integer = -1
        Public Property TextAlign() As HorizontalAlignment = Windows.Forms.HorizontalAlignment.Left
        Public Property DisplayIndex() As Integer = 0
    End Class

    Public Shared Sub Load(ByRef listView1 As System.Windows.Forms.ListView)
        Dim FileName As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, listView1.Name & ".xml")

        If File.Exists(FileName) = False Then
            Exit Sub
        End If

        Dim listviewsettings As listviewcontrol = Nothing

        Try
            listviewsettings = XmlSerializer.Deserialize(FileName, GetType(ListViewControl))
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try


        '---now setup the listview
        If (listviewsettings Is Nothing) = False Then
            ' BeginUpdate and EndUpdate suspend redrawing while the columns are replaced, so the
            ' control repaints once.
            listView1.BeginUpdate()
            listView1.GridLines = listviewsettings.GridLines
            listView1.CheckBoxes = listviewsettings.CheckBoxes
            listView1.HideSelection = listviewsettings.HideSelection
            listView1.MultiSelect = listviewsettings.MultiSelect
            listView1.Columns.Clear()

            For x As Integer = 0 To listviewsettings.ListViewColumns.Count - 1
                Dim c as new ColumnHeader
                ' Rebuilt columns get new names such as "<control name>Column0" and "<control
                ' name>Column1", so names given at design time are not restored.
                c.Name = listView1.Name & "Column" & x.ToString
                c.Text = listviewsettings.ListViewColumns(x).Title
                c.Width = listviewsettings.ListViewColumns(x).Width
                c.TextAlign = listviewsettings.ListViewColumns(x).TextAlign
                c.DisplayIndex = listviewsettings.ListViewColumns(x).DisplayIndex
                listView1.Columns.Add(c)
                c = nothing
            Next

            listView1.EndUpdate()
        End If
    End Sub

    Public Shared Sub Save(ByRef listView1 As System.Windows.Forms.ListView)
        Dim FileName As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, listView1.Name & ".xml")
        Dim li As New ListViewControl

        For x As Integer = 0 To listView1.Columns.Count - 1
            ' Both the collection position and DisplayIndex are stored, so a column that was
            ' dragged to a new place reappears there after Load.
            Dim lc As New ListViewControlColumns(listview1.Columns(x).Width, listView1.Columns(x).Text, listView1.Columns(x).TextAlign, listView1.Columns(x).DisplayIndex)
            li.ListViewColumns.Add(lc)
            lc = Nothing
        Next

        li.CheckBoxes = listview1.CheckBoxes
        li.GridLines = listview1.GridLines
        li.HideSelection = listview1.HideSelection
        li.MultiSelect = listview1.MultiSelect

        Try
            XmlSerializer.Serialize(FileName, GetType(ListViewControl), li)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Public Shared Sub Setup(ByRef listView1 As System.Windows.Forms.ListView)
        listView1.BeginUpdate()
        ' View is not saved, so this call is what puts the control into details view, where the
        ' saved columns are shown.
        listView1.View = View.Details
        listView1.HideSelection = False
        listView1.FullRowSelect = True
        listView1.HoverSelection = False
        listView1.HotTracking = False
        listView1.MultiSelect = False
        listView1.EndUpdate()
    End Sub
End Class
