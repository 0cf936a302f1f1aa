' A ComboBox that starts as a drop-down list showing up to 15 items. It fills its list either from
' a delimited string or, for FieldType_Flag, from the typecname column of
' cBase.dv_FieldType(True). In list style, assigning Text selects the exactly matching item
' instead of setting free text.
Option Strict On

Public Class myCombobox
    Inherits ComboBox
    Public mEyeableMaxItems As Integer = 15
    Public Sub New()
        MyBase.New()
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        ' Read once here, so changing mEyeableMaxItems after construction has no effect on the
        ' drop-down.
        Me.MaxDropDownItems = mEyeableMaxItems
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            If Me.DropDownStyle = ComboBoxStyle.DropDownList Then
                If Me.Items.Count <> 0 Then
                    ' FindStringExact returns -1 when nothing matches, which clears the selection;
                    ' an empty list is skipped entirely.
                    Me.SelectedIndex = Me.FindStringExact(Value)
                End If
            Else
                MyBase.Text = Value
            End If

        End Set
    End Property

    Public Sub AddListItem(ByVal flag As Integer)
        Me.Items.Clear()
        ' Only FieldType_Flag fills the list. Any other flag leaves it empty.
        If flag = FieldType_Flag Then
            Dim uTable As DataView = cBase.dv_FieldType(True)
            With Me
                .Items.Clear()
                Dim i As Integer
                For i = 0 To uTable.Count - 1

                    .Items.Add(uTable.Item(i).Item("typecname"))
                Next
            End With

        End If
    End Sub

    Public Sub AddListItem(ByVal listdata As String, Optional ByVal strSplit As String = ";")
        Items.Clear()
        Dim strList() As String = Split(listdata, strSplit)
        Items.AddRange(strList)
    End Sub




    ''' <summary>
    ''' With the default empty delimiter, Split returns the whole string as one item.
    ''' </summary>
    Public Sub New(ByVal listData As String, Optional ByVal strSplit As String = "")
        Me.New()
        Me.AddListItem(listData, strSplit)
    End Sub

End Class
