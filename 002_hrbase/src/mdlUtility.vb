' A plain settings holder describing one field. It keeps two names, an edit control type from
' mdlConst.EditType, a data string, a collect id, and read-only, default-value, nullable and
' unique flags. Each is a read/write property over its own private field. Option Strict On
' requires every narrowing conversion in this file to be written out.
Option Strict On
Imports hr_base.CrptTool
Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Public Class FldProp
    Private mEType As mdlConst.EditType
    Private mVal As Object
    Private mData As String
    Private mFldName As String
    Private mFldCName As String
    Private mReadOnly As Boolean
    Private mCollectID As Integer
    Private mDefaultVal As Object
    Private mNullable As Boolean
    Private mFUnique As Boolean
    Property EditCtrlType() As mdlConst.EditType
        Get
            Return mEType
        End Get
        Set(ByVal Value As mdlConst.EditType)
            mEType = Value
        End Set
    End Property
    Property FldName() As String
        Get
            Return mFldName
        End Get
        Set(ByVal Value As String)
            mFldName = Value
        End Set
    End Property
    Property FldCName() As String
        Get
            Return mFldCName
        End Get
        Set(ByVal Value As String)
            mFldCName = Value
        End Set
    End Property
    Property OnlyRead() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mReadOnly = Value
        End Set
    End Property
    Property Data() As String
        Get
            Return mData
        End Get
        Set(ByVal Value As String)
            mData = Value
        End Set
    End Property
    Property CollectID() As Integer
        Get
            Return mCollectID
        End Get
        Set(ByVal Value As Integer)
            mCollectID = Value
        End Set
    End Property
    ''' <summary>
    ''' Typed Object, so a default of any type, or Nothing, can be kept.
    ''' </summary>
    Property DefaultVal() As Object
        Get
            Return mDefaultVal
        End Get
        Set(ByVal Value As Object)
            mDefaultVal = Value
        End Set
    End Property
    Property Nullable() As Boolean
        Get
            Return mNullable
        End Get
        Set(ByVal Value As Boolean)
            mNullable = Value
        End Set
    End Property
    Property FUnique() As Boolean
        Get
            Return mFUnique
        End Get
        Set(ByVal Value As Boolean)
            mFUnique = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets six settings through the properties. Read-only is off unless mOnlyRead is passed.
    ''' DefaultVal, Nullable and FUnique keep Nothing, False and False until set.
    ''' </summary>
    Sub New(ByVal fldname As String, ByVal fldcname As String, ByVal EType As mdlConst.EditType, ByVal data As String, ByVal collectid As Integer, Optional ByVal mOnlyRead As Boolean = False)
        Me.FldName = fldname
        Me.FldCName = fldcname
        Me.EditCtrlType = EType
        Me.Data = data
        Me.CollectID = collectid
        Me.OnlyRead = mOnlyRead
    End Sub
    ''' <summary>
    ''' Leaves every setting at its type default: Nothing for strings and objects, 0 for CollectID
    ''' and the edit type, and False for the flags.
    ''' </summary>
    Sub New()

    End Sub
End Class
