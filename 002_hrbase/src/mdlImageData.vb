' Maps named image positions in one shared ImageList onto the buttons of the application's
' toolbars and onto single Buttons. The constants are indexes into mainImageList, so its images
' must sit in the order these numbers expect. Several names share an index (16, 17 and 19). Each
' SetToolbarImage routine first attaches mainImageList to the toolbar and then sets ImageIndex on
' buttons picked by position. Each routine therefore depends on the form's toolbar having its
' buttons in that exact order. SetButtonImage does the same for a single Button.
Option Strict Off
Option Explicit On

Friend Module mdlImageData
    'images size in toolbars
    Public Const IMG_WIDTH As Integer = 16        '按钮大小,缺省设计期16*16
    ''' <summary>
    ''' Assigning -1 to ImageIndex leaves a button without an image.
    ''' </summary>
    Public Const IMG_NONE As Integer = -1
    '---------------------------------------------------------
    'common used picture
    Public Const IMG_NEW As Integer = 0
    Public Const IMG_OPEN As Integer = 1
    Public Const IMG_SAVE As Integer = 2
    Public Const IMG_PRINT As Integer = 3
    Public Const IMG_PRIVIEW As Integer = 4
    Public Const IMG_SEARCH As Integer = 5
    Public Const IMG_CUT As Integer = 6
    Public Const IMG_COPY As Integer = 7
    Public Const IMG_PASTE As Integer = 8
    Public Const IMG_UNDO As Integer = 9
    Public Const IMG_TASK As Integer = 10
    Public Const IMG_WRITE As Integer = 11
    Public Const IMG_12 As Integer = 12
    Public Const IMG_13 As Integer = 13
    Public Const IMG_TEXT As Integer = 14
    Public Const IMG_EDITABLE As Integer = 15
    Public Const IMG_READONLY As Integer = 16
    ''' <summary>
    ''' IMG_READONLY and IMG_NEWNODE both resolve to image 16, so replacing that picture changes
    ''' both uses.
    ''' </summary>
    Public Const IMG_NEWNODE As Integer = 16
    '查看形态
    Public Const IMG_COLLECT As Integer = 17
    Public Const IMG_VIEW As Integer = 17
    '查询结果
    Public Const IMG_REFRESH As Integer = 18
    Public Const IMG_DELETE As Integer = 19
    ''' <summary>
    ''' IMG_DELETE and IMG_CLOSE1 share index 19, while IMG_CLOSE is the separate image 35.
    ''' </summary>
    Public Const IMG_CLOSE1 As Integer = 19
    Public Const IMG_MULTIFORM As Integer = 20 '浏览型
    Public Const IMG_SINGLEFORM As Integer = 21 '表格型
    Public Const IMG_SAVEAS As Integer = 22
    Public Const IMG_OK As Integer = 23
    Public Const IMG_EXTEND As Integer = 24  '扩展
    Public Const IMG_EXPORT As Integer = 25

    Public Const IMG_SEARCH_2 As Integer = 26
    Public Const IMG_BACK As Integer = 27
    Public Const IMG_WORD As Integer = 28
    Public Const IMG_ZOOMIN As Integer = 29
    Public Const IMG_ZOOMOUT As Integer = 30
    Public Const IMG_SET As Integer = 31
    Public Const IMG_RELATE As Integer = 32
    Public Const IMG_GROUP As Integer = 33
    Public Const IMG_USER As Integer = 34
    Public Const IMG_CLOSE As Integer = 35
    Public Const IMG_STATISTICAL As Integer = 36
    Public Const IMG_ROWS As Integer = 37
    Public Const IMG_COLS As Integer = 38
    Public Const IMG_CLEAR As Integer = 39
    Public Const IMG_GO As Integer = 40
    ''' <summary>
    ''' This list is a reference shared by every routine below, so each toolbar or button given it
    ''' shows the images this one instance holds.
    ''' </summary>
    Public mainImageList As New ImageList

    ''' <summary>
    ''' Buttons are addressed by position, so the toolbar needs at least as many buttons as the
    ''' highest index set here, or an exception is thrown.
    ''' </summary>
    Public Sub SetToolbarImage_frmStructManager(ByRef tb As ToolBar)
        ' The list is attached first, so each following ImageIndex is read as a position in
        ' mainImageList.
        tb.ImageList = mainImageList
        tb.Buttons(0).ImageIndex = IMG_SAVE
        tb.Buttons(1).ImageIndex = IMG_RELATE
        tb.Buttons(2).ImageIndex = IMG_CLOSE

    End Sub

    Public Sub SetToolbarImage_frmOption(ByRef tb As ToolBar)
        tb.ImageList = mainImageList
        ' Only buttons 1, 3 and 5 get images here and buttons 0, 2 and 4 are left as the form set
        ' them, yet the toolbar still needs at least six buttons.
        tb.Buttons(1).ImageIndex = IMG_SAVE
        tb.Buttons(3).ImageIndex = IMG_WRITE
        tb.Buttons(5).ImageIndex = IMG_CLOSE
    End Sub

    Public Sub SetToolbarImage(ByRef tb As ToolBar)
        tb.ImageList = mainImageList
        ' This is a two-button layout with save at position 0 and close at position 1.
        tb.Buttons(0).ImageIndex = IMG_SAVE
        tb.Buttons(1).ImageIndex = IMG_CLOSE
    End Sub

    Public Sub SetToolbarImage_frmMaster(ByRef tb As ToolBar)
        tb.ImageList = mainImageList
        ' Eight buttons are addressed, positions 0 to 7, so inserting a button on the form shifts
        ' every later image by one.
        tb.Buttons.Item(0).ImageIndex = IMG_COLLECT
        tb.Buttons.Item(1).ImageIndex = IMG_SAVE
        tb.Buttons.Item(2).ImageIndex = IMG_SEARCH_2
        tb.Buttons.Item(3).ImageIndex = IMG_EXPORT
        tb.Buttons.Item(4).ImageIndex = IMG_EDITABLE
        tb.Buttons.Item(5).ImageIndex = IMG_SET
        tb.Buttons.Item(6).ImageIndex = IMG_BACK
        tb.Buttons.Item(7).ImageIndex = IMG_CLOSE

    End Sub

    Public Sub SetToolbarImage_frmViewWizard(ByRef tb As ToolBar)
        tb.ImageList = mainImageList
        tb.Buttons.Item(0).ImageIndex = IMG_SINGLEFORM
        tb.Buttons.Item(1).ImageIndex = IMG_MULTIFORM
    End Sub

    ''' <summary>
    ''' Sets both the main toolbar and the second toolbar tb_.
    ''' </summary>
    Public Sub SetToolbarImage_frmCondition(ByRef tb As ToolBar, ByRef tb_ As ToolBar)
        ' Both toolbars receive the same ImageList instance, and the second toolbar needs only two
        ' buttons.
        tb.ImageList = mainImageList
        tb.Buttons.Item(0).ImageIndex = IMG_OPEN
        tb.Buttons.Item(1).ImageIndex = IMG_SAVE
        tb.Buttons.Item(2).ImageIndex = IMG_SAVEAS
        tb.Buttons.Item(3).ImageIndex = IMG_OK
        tb.Buttons.Item(4).ImageIndex = IMG_CLEAR
        tb.Buttons.Item(5).ImageIndex = IMG_CLOSE
        tb_.ImageList = mainImageList
        tb_.Buttons.Item(0).ImageIndex = IMG_EXTEND
        tb_.Buttons.Item(1).ImageIndex = IMG_SEARCH_2
    End Sub

    Public Sub SetToolbarImage_frmCalculation(ByRef tb As ToolBar)

        tb.ImageList = mainImageList
        tb.Buttons.Item(0).ImageIndex = IMG_OPEN
        tb.Buttons.Item(1).ImageIndex = IMG_SAVE
        tb.Buttons.Item(2).ImageIndex = IMG_SAVEAS
        tb.Buttons.Item(3).ImageIndex = IMG_SEARCH_2
        tb.Buttons.Item(4).ImageIndex = IMG_CLEAR
        tb.Buttons.Item(5).ImageIndex = IMG_STATISTICAL
        tb.Buttons.Item(6).ImageIndex = IMG_CLOSE
    End Sub

    Public Sub SetToolbarImage_frmStatistic(ByRef tb As ToolBar)

        tb.ImageList = mainImageList
        tb.Buttons.Item(0).ImageIndex = IMG_OPEN
        tb.Buttons.Item(1).ImageIndex = IMG_SAVE
        tb.Buttons.Item(2).ImageIndex = IMG_SAVEAS
        tb.Buttons.Item(3).ImageIndex = IMG_ROWS
        tb.Buttons.Item(4).ImageIndex = IMG_COLS
        tb.Buttons.Item(5).ImageIndex = IMG_SEARCH_2
        tb.Buttons.Item(6).ImageIndex = IMG_CLEAR
        tb.Buttons.Item(7).ImageIndex = IMG_STATISTICAL
        tb.Buttons.Item(8).ImageIndex = IMG_EXPORT
        tb.Buttons.Item(9).ImageIndex = IMG_CLOSE

    End Sub

    Public Sub SetToolbarImage_frmStatCond(ByRef tb As ToolBar)


        tb.ImageList = mainImageList
        tb.Buttons.Item(0).ImageIndex = IMG_NEW
        ' Button 1 shows image 19 under its IMG_CLOSE1 name, while button 5 uses the separate
        ' IMG_CLOSE image 35.
        tb.Buttons.Item(1).ImageIndex = IMG_CLOSE1
        tb.Buttons.Item(2).ImageIndex = IMG_CLEAR
        tb.Buttons.Item(3).ImageIndex = IMG_GO
        tb.Buttons.Item(4).ImageIndex = IMG_OK
        tb.Buttons.Item(5).ImageIndex = IMG_CLOSE

    End Sub

    Public Sub SetToolbarImage_frmStatisticResult(ByRef tb As ToolBar)

        tb.ImageList = mainImageList
        tb.Buttons.Item(0).ImageIndex = IMG_STATISTICAL
        tb.Buttons.Item(1).ImageIndex = IMG_CLOSE

    End Sub

    '--------------------------------------------------
    '  9. 按钮(Button)设置
    '  9.1 设置按钮图像
    '--------------------------------------------------
    Public Sub SetButtonImage(ByRef b As Button, ByVal i As Integer)
        ' Any index may be passed, including IMG_NONE. MiddleLeft keeps the picture at the left
        ' edge, centred vertically.
        b.ImageList = mainImageList
        b.ImageIndex = i
        b.ImageAlign = ContentAlignment.MiddleLeft
    End Sub
End Module
