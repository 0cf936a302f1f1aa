' Builds a record editor from field metadata: the first table of the data set becomes a page of
' label and editor pairs bound to the master view, and each further table becomes a page holding
' one grid of child rows. The editors are given the form's BindingContext, so the CurrencyManager
' kept in cm drives them together, and the navigation buttons and the Position property only move
' cm. Each move runs PositionChanged, which filters every grid to rows whose pid equals the
' current id and points image and blob boxes at that record. The form's Tag is bound to the master
' id; a value below 1 marks an unsaved new record, which blocks adding another record and opening
' child pages. Grid column styles are built the first time a child page is selected.
Partial Public Class frmMasterEdit

    Private Const ColGap As Integer = 5 '控件间竖向间距
    Private Const RowGap As Integer = 5 '控件间横向间距
    Private ctrlsize As New System.Drawing.Size(178, 21) '控件大小

    '表格中起始位置
    Private Const posX As Integer = 1
    Private Const posY As Integer = 8
    ''' <summary>
    ''' Distance from the left edge of a label and editor pair to its editor, leaving room for the
    ''' label.
    ''' </summary>
    Private Const LblWidth As Integer = 75

    ''' <summary>
    ''' dvfields lists the fields of every table, ds gives one tab page per table in order, and
    ''' dvMaster is the view the first page's editors bind to.
    ''' </summary>
    Public Sub New(ByVal dvfields As DataView, ByVal ds As DataSet, ByVal dvMaster As DataView)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        Dim tabview As TabPage
        Dim ctrl As Control
        Dim colctrl As Integer 'ctrl在第几列
        Dim i As Integer
        Dim tname As String
        Dim tablename As String
        Dim caption As String
        Dim lblyPos As Integer
        Dim lblxPos As Integer

        Dim myEdittype As mdlConst.EditType

        For i = 0 To ds.Tables.Count - 1

            tablename = ds.Tables(i).TableName
            '增加TabPage
            tabview = New TabPage(GetStructItemName(tablename, "fcname"))
            tabview.Dock = DockStyle.Fill
            TabControl1.TabPages.Add(tabview)
            ' Mono sizes a new page only at its next layout; the fields anchored right need its size now.
            tabview.Size = TabControl1.DisplayRectangle.Size


            '为TabPage增加控件
            Dim lbl As Label

            ' Restricts the shared field view to this table's fields; the same view is later
            ' handed to GenerateTableStyle.
            dvfields.RowFilter = "tname='" & tablename & "'"
            dvfields.Sort = "order"

            lblxPos = posX
            lblyPos = posY

            If i = 0 Then
                '第一页，单个记录
                For colctrl = 0 To dvfields.Count - 1

                    ' Only the first space-separated word of the name column is used as the bound
                    ' column name.
                    tname = Split(dvfields.Item(colctrl)("name"), " ")(0)
                    caption = GetStructItemName(tname, "fcname")

                    ' The edit type picks the control; image and blob fields get no binding and
                    ' keep their column name in Tag instead.
                    myEdittype = GetStructItemTypeID(tname)

                    Select Case myEdittype
                        Case EditType.CheckBox
                            ctrl = New myCheckBox()
                            Dim bCheck As New Binding("checked", dvMaster, tname)
                            ' An empty bit shows unchecked, as the other forms' check boxes do.
                            AddHandler bCheck.Format, AddressOf NullToBoolean
                            ctrl.DataBindings.Add(bCheck)

                        Case EditType.StringTextBox, EditType.NumericTextBox, EditType.IntegerTextBox
                            ctrl = New myTextBox()
                            CType(ctrl, myTextBox).DType = myEdittype
                            ' An empty box is stored as null: under Mono "" parses to no number.
                            Dim bText As New Binding("text", dvMaster, tname)
                            AddHandler bText.Parse, AddressOf String2Null
                            ctrl.DataBindings.Add(bText)
                        Case EditType.MemoTextBox
                            ctrl = New MemoTextbox()
                            ' Under Mono a UserControl bound before it has a parent makes a BindingContext
                            ' of its own, whose record Next and Previous do not move: it gets the form's.
                            ctrl.BindingContext = BindingContext
                            ctrl.DataBindings.Add(New Binding("text", dvMaster, tname))
                        Case EditType.myComboBox
                            ' The drop-down items come from the field's data entry, one per
                            ' CRLF-separated line.
                            ctrl = New myCombobox(GetStructItemData(tname, "data"), vbCrLf)
                            ctrl.DataBindings.Add(New Binding("text", dvMaster, tname))
                        Case EditType.myDTPicker
                            ctrl = New myDateTimePicker()
                            ' An empty date is stored as null, not as DateTime.MinValue.
                            Dim bDate As New Binding("text", dvMaster, tname)
                            AddHandler bDate.Parse, AddressOf String2Null
                            ctrl.DataBindings.Add(bDate)
                        Case EditType.TreeViewBox
                            ctrl = New TreeViewBox
                            ctrl.BindingContext = BindingContext
                            ' The tree is filled from the field's collectid, showing code and
                            ' name, and its value is bound to the column.
                            cBase.InitTreeViewBox(ctrl, CInt(mdlStructItem.GetStructItemData(tname, "collectid")), "code;name", "code;name")
                            CType(ctrl, TreeViewBox).DataBindings.Add(New Binding("value", dvMaster, tname))
                        Case EditType.ImageBox
                            ctrl = New ImageBox
                            ' The column name in Tag is passed to SetImageInfo by PositionChanged.
                            ctrl.Tag = tname
                        Case EditType.BlobFile
                            ctrl = New BlobFileBox
                            ctrl.Tag = tname
                    End Select

                    lbl = New Label()
                    lbl.Text = caption

                    lbl.Font = New Font("Tahoma", 8)
                    lbl.AutoSize = True
                    ' Labels sit at the pair's left plus RowGap, editors at the pair's left plus
                    ' LblWidth: for the first field the label lands at x=6 and the editor at x=76,
                    ' y=8.
                    lbl.Location = New Point(lblxPos + RowGap, lblyPos)
                    lbl.Height = ctrlsize.Height
                    ctrl.Location = New Point(lblxPos + LblWidth, lblyPos)
                    ctrl.Size = ctrlsize
                    ' Mono binds a field put on the page after the form's BindingContext is made only
                    ' when the field is given it.
                    ctrl.BindingContext = BindingContext
                    tabview.Controls.Add(ctrl)
                    tabview.Controls.Add(lbl)

                    ' Fields fill two columns: even indexes move right by 178+75+5=258 (next pair
                    ' at x=259), odd indexes return to x=1 and move down by 21+5=26 (next row at
                    ' y=34).
                    If colctrl Mod 2 = 0 Then
                        lblxPos += ctrlsize.Width + LblWidth + RowGap
                    Else
                        lblyPos += ctrlsize.Height + ColGap
                        lblxPos = posX
                        ' Only right-column editors stretch with the page width.
                        ctrl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                    End If

                    lbl = Nothing

                Next
                ' The master table name is read back by PositionChanged for image and blob boxes.
                tabview.Tag = dvMaster.Table.TableName
                ' Keeps the current record's id in the form's Tag; btnNext and the tab handler
                ' read it to tell a saved record from a new one.
                Me.DataBindings.Add(New Binding("tag", dvMaster, "id"))
            Else
                Dim dtg As MyDataGrid

                dtg = New MyDataGrid
                With dtg
                    .CanMoveRow = True
                    .Location = New Point(lblxPos, lblyPos)
                    ' Fills the page with a margin, relying on the page size set above: width is
                    ' page width minus 2, height is page height minus 16.
                    .Width = tabview.Width - lblxPos * 2
                    .Height = tabview.Height - lblyPos * 2
                    .CaptionVisible = False
                    .ParentRowsVisible = False
                    .DataSource = ds.Tables(i).DefaultView
                    ' Sorts the child rows by their status column.
                    CType(.DataSource, DataView).Sort = "status"
                    .Name = ds.Tables(i).TableName
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    .Tag = "" '表示未载入字段过滤的列
                End With
                tabview.Controls.Add(dtg)

            End If
            ctrl = Nothing

            tabview = Nothing
        Next

        ' Kept for building grid column styles on a child page's first visit.
        m_dvfields = dvfields

        ' Every editor shares this BindingContext, so moving this manager moves them all and
        ' raises PositionChanged.
        cm = DirectCast(BindingContext(dvMaster), CurrencyManager)
        AddHandler cm.PositionChanged, New EventHandler(AddressOf Me.PositionChanged)
    End Sub

    Dim cm As CurrencyManager
    Dim m_dvfields As DataView
    Public Sub PositionChanged(ByVal sender As Object, ByVal e As EventArgs)
        '每记录位置改换时需要
        If cm.Position = -1 Then Return
        '一是调整各表的过滤
        Dim myview As DataView
        Dim ID As Integer
        Dim i As Integer

        ' A row just added has no id yet; it shows no sub-rows and no picture.
        ID = GetInt(CType(cm.Current, DataRowView)("id"))
        ' Starts at 1 because page 0 holds the editors; every other page holds its grid as control
        ' 0.
        For i = 1 To TabControl1.TabPages.Count - 1
            Dim dtg As DataGrid = CType(TabControl1.TabPages(i).Controls.Item(0), DataGrid)

            myview = CType(dtg.DataSource, DataView)
            ' For id 42 the filter is "pid=42", so each grid shows only that record's child rows.
            myview.RowFilter = "pid=" & ID.ToString

        Next

        '二是调整各列中的ImageBox
        Dim ctrl As Control
        Dim tabview As TabPage

        tabview = TabControl1.TabPages.Item(0)

        Dim j As Integer
        For j = 0 To tabview.Controls.Count - 1
            ctrl = tabview.Controls(j)

            ' Compares exact types, so a class derived from ImageBox or BlobFileBox is not
            ' matched.
            If ctrl.GetType Is GetType(ImageBox) Then
                CType(ctrl, ImageBox).SetImageInfo(ID, tabview.Tag, tabview.Controls.Item(j).Tag)
            ElseIf ctrl.GetType Is GetType(BlobFileBox) Then
                CType(ctrl, BlobFileBox).SetBlobInfo(ID, tabview.Tag, tabview.Controls.Item(j).Tag)

            End If
        Next

    End Sub

    Private Sub chkMultiLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultiLine.CheckedChanged
        TabControl1.Multiline = chkMultiLine.Checked
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        ' Stops at the first record rather than wrapping.
        If cm.Position > 0 Then cm.Position -= 1

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim ID As Integer

        ' At the last record Next adds a new one, but only if the current record already has an
        ' id; an unsaved new record blocks a second one.
        If cm.Position = cm.Count - 1 Then
            ID = GetInt(Tag)
            '区分新加的还是读取的/
            If ID > 0 Then
                cm.AddNew()
                ' Returns to the editor page, since child pages cannot be opened for an unsaved
                ' record.
                TabControl1.SelectedIndex = 0
            End If
        Else
            cm.Position += 1
        End If

    End Sub
    Public Property Position() As Integer
        Get
            Return cm.Position
        End Get
        Set(ByVal Value As Integer)
            ' The manager raises no change event when the value does not move, so the refresh is
            ' run by hand to reload filters and images.
            If cm.Position = Value Then
                '若相等，强制更新
                Me.PositionChanged(Nothing, Nothing)
            End If
            cm.Position = Value
        End Set
    End Property

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        cm.Position = 0
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        ' With no records this sets -1, which PositionChanged ignores.
        cm.Position = cm.Count - 1
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        With TabControl1
            If .SelectedIndex = 0 Then Return

            ' Child rows need the parent's id for their pid filter, so a record without one sends
            ' the user back to page 0.
            If GetInt(Tag) < 1 Then
                '需先保存
                .SelectedIndex = 0
                MsgBox("对于新增的记录，必须先保存后才能修改子集！")
                Return
            End If

            ' The page Tag "load" marks a grid whose column style was already built, so it is
            ' built once per page.
            If .TabPages(.SelectedIndex).Tag = "load" Then
                Return
            Else
                '初始化DataGrid
                Dim dtg As DataGrid
                Dim str As String

                dtg = CType(.TabPages(.SelectedIndex).Controls.Item(0), DataGrid)
                str = dtg.Name
                dtg.TableStyles.Clear()

                ' The grid's name is its table name, which GenerateTableStyle uses with the stored
                ' field view.
                dtg.TableStyles.Add(GenerateTableStyle(str, m_dvfields))
                .TabPages(.SelectedIndex).Tag = "load"
            End If
        End With
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
