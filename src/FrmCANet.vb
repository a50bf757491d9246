' Holds the state this form keeps for a TCP link to a remote server: the client socket, target
' address and port, a receive buffer, connection and receive flags, and per-channel CAN settings,
' alongside the standard constructor and Dispose pattern.
Option Explicit On
Imports System.Threading
Imports System.Net.Sockets
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form release its resources even if disposing the
        ' component container throws.
        Try
            ' Child components are released only on an explicit Dispose call, not when disposing
            ' is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 設計工具所需的
    Private components As System.ComponentModel.IContainer

    Public mTcp As System.Net.Sockets.TcpClient                  'tcp客户
    Private mIPAddress As String                                 '远端服务器IP地址 
    ''' <summary>
    ''' The default port 22080 fits within the Short maximum of 32767.
    ''' </summary>
    Private mPort As Short = 22080                               '远端服务器端口
    Private Const READ_BUFFER_SIZE = 1000
    ''' <summary>
    ''' A VB array size is its upper index, so this buffer holds 1001 bytes, indices 0 to 1000.
    ''' </summary>
    Dim readBuffer(READ_BUFFER_SIZE) As Byte
    Dim RecOK As Boolean = False
    Dim appRecOK As Boolean = False
    Dim isConnect As Boolean = False
    Dim UpdateColor As Color = Color.Red
    Dim mTVDevice1 As String = "IP Address Info"
    Dim mTVDevice2 As String = "CAN1 Info"
    Dim mTVDevice3 As String = "CAN2 Info"
    Public FILTER_NUM = 12
    ''' <summary>
    ''' The upper bound of 2 gives three CanSet slots, indices 0 to 2.
    ''' </summary>
    Dim gCANSet(2) As CanSet
    Dim recLen As Integer
    Dim deviceType As Byte
    Dim isHaveData As Boolean = False

    Dim ConnetIntervalTimer As Int16 = 0
    Dim RecCanopen As Boolean
    Dim recCOStr As String

    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents txtStopID_V3 As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents cmbFilterMode_V3 As System.Windows.Forms.ComboBox
    Friend WithEvents txtStartID_V3 As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents labFilter As System.Windows.Forms.Label
    Friend WithEvents labNum As System.Windows.Forms.Label
    Friend WithEvents labFilterCH As System.Windows.Forms.Label


    Dim mdeviceSn As String = ""
    Dim deviceSn As String = ""

End Class
