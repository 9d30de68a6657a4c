Imports NationalInstruments.NI4882
Imports System.IO.Ports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnAmpSetScaleRef As System.Windows.Forms.Button
    Friend WithEvents btnAmpGetCooltime As System.Windows.Forms.Button
    Friend WithEvents nudAmpScaleFwd As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAmpSetCooltime As System.Windows.Forms.Button
    Friend WithEvents nudAmpScaleRef As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblAmpCal7 As System.Windows.Forms.Label
    Friend WithEvents btnAmpScaleFwdGet As System.Windows.Forms.Button
    Friend WithEvents btnAmpScaleRefGet2 As System.Windows.Forms.Button
    Friend WithEvents btnAmpScaleRefGet As System.Windows.Forms.Button
    Friend WithEvents btnAmpSetScaleRef2 As System.Windows.Forms.Button
    Friend WithEvents btnAmpSetScaleFwd2 As System.Windows.Forms.Button
    Friend WithEvents lblAmpCal3 As System.Windows.Forms.Label
    Friend WithEvents btnAmpScaleFwdGet2 As System.Windows.Forms.Button
    Friend WithEvents lblAmpCal1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents tbxAmpCalibrateResponse As System.Windows.Forms.TextBox
    Friend WithEvents lblAmpCal5_2 As System.Windows.Forms.Label
    Friend WithEvents lblAmpCal7_2 As System.Windows.Forms.Label
    Friend WithEvents nudAmpOutputLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAmpGetOutputLimit As System.Windows.Forms.Button
    Friend WithEvents btnAmpSetOutputLimit As System.Windows.Forms.Button
    Friend WithEvents lblAmpCal5 As System.Windows.Forms.Label
    Friend WithEvents lblAmpCal6_2 As System.Windows.Forms.Label
    Friend WithEvents nudAmpTempLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAmpGetTempLimit As System.Windows.Forms.Button
    Friend WithEvents btnAmpSetTempLimit As System.Windows.Forms.Button
    Friend WithEvents lblAmpCal6 As System.Windows.Forms.Label
    Friend WithEvents btnAmpUpdateQuery As System.Windows.Forms.Button
    Friend WithEvents txtAmpSerialNumberText As System.Windows.Forms.TextBox
    Friend WithEvents btnAmpSetSNText As System.Windows.Forms.Button
    Friend WithEvents pbxAmpStatusPicture As System.Windows.Forms.PictureBox
    Friend WithEvents pbxAmpGsiPanel As System.Windows.Forms.PictureBox
    Friend WithEvents btnAmpType As System.Windows.Forms.Button
    Friend WithEvents btnAmpGsiFLoc As System.Windows.Forms.Button
    Friend WithEvents btnAmpGsiStatus As System.Windows.Forms.Button
    Friend WithEvents btnAmpGsiFTrip As System.Windows.Forms.Button
    Friend WithEvents btnAmpGsiCurrent As System.Windows.Forms.Button
    Friend WithEvents tbxAmpCustomAuto As System.Windows.Forms.TextBox
    Friend WithEvents tbxAmpCustomAutoQuery As System.Windows.Forms.TextBox
    Friend WithEvents lblAmpCal4 As System.Windows.Forms.Label
    Friend WithEvents lblAmpCal2 As System.Windows.Forms.Label
    Friend WithEvents btnAmpUpdateVerify As System.Windows.Forms.Button

#Region " Declarations "
    ' Windows messages for device change notification
    Private Const WM_DEVICECHANGE As UInt32 = &H219 'See WinUser.h
    ''' <summary>
    ''' For arrival and removal messages, lParam points to a DEV_BROADCAST_HDR whose dbch_devicetype
    ''' says which kind of device changed. Message.WParam is an IntPtr, so it has to be converted
    ''' before it is compared with these UInt32 values.
    ''' </summary>
    Private Const DBT_DEVICEARRIVAL As UInt32 = &H8000 'A device or piece of media has been inserted and is now available
    Private Const DBT_DEVICEREMOVEPENDING As UInt32 = &H8003 'Permission is requested to remove a device or piece of media
    ''' <summary>
    ''' A surprise removal, such as pulling a device out without ejecting it, arrives as this
    ''' message with no DBT_DEVICEREMOVEPENDING before it, so handling a removal cannot rely on the
    ''' pending message having been seen.
    ''' </summary>
    Private Const DBT_DEVICEREMOVECOMPLETE As UInt32 = &H8004 'A device or piece of media has been removed
    ''' <summary>
    ''' Windows sends this one to every top-level window without any registration, and its lParam
    ''' carries no data. The arrival and removal messages for most device classes only arrive after
    ''' RegisterDeviceNotification.
    ''' </summary>
    Private Const DBT_DEVNODES_CHANGED As UInt32 = &H7
    ''' <summary>
    ''' Like DBT_DEVNODES_CHANGED, this carries no lParam data, so nothing tells which device is
    ''' involved.
    ''' </summary>
    Private Const DBT_CONFIGCHANGED As UInt32 = &H18

    Private CurrCommand As String
    ' Multithreading decs
    Private AutoThread As System.Threading.Thread
    ''' <summary>
    ''' Controls belong to the UI thread. Code running on AutoThread or TestThread must go through
    ''' Invoke or BeginInvoke to read or change any control declared above.
    ''' </summary>
    Private TestThread As System.Threading.Thread

    Private ret As Object
    ''' <summary>
    ''' These are declared As Object, so any arithmetic or assignment to a form size through them is
    ''' late bound. It is only checked at run time.
    ''' </summary>
    Private WindowWidth_Default As Object 'Can be used to reset the Window Width back to original value
    Private WindowHeight_Default As Object 'Can be used to reset the Window Height back to original value
    Private ButtonHeight_Default As Object 'Can be used to reset the Button Height back to original value


    'Amplifier declarations
    Private amp As Sydelin.Amplifier
    ''' <summary>
    ''' Until it is assigned, this holds whichever AmpModeEnum member has the value 0.
    ''' </summary>
    Private AmpMode As AmpModeEnum
    ''' <summary>
    ''' List(Of T) is not synchronised. If more than one thread reads or changes this list, each
    ''' access has to share one lock.
    ''' </summary>
    Private autoQueries As List(Of Query)

    ' Amp panel stuff

    ' gsi panel pages:

    ' panel graphics
    Private litpixels() As Rectangle
    ''' <summary>
    ''' Rectangle is a value type. Changing an element means writing through the array index;
    ''' changing a copy taken from the array leaves the array as it was.
    ''' </summary>
    Private unlitpixels() As Rectangle

    ' fault button
    Private button_bound_out As Rectangle
    Private button_bound_mid As Rectangle
    Private button_bound_in As Rectangle
    ''' <summary>
    ''' These are declared as Brush rather than SolidBrush, so a gradient or texture brush can also
    ''' be assigned here.
    ''' </summary>
    Private button_litbrush As Brush
    Private button_unlitbrush As Brush
    Private button_metal As Brush
    Private button_lit As Boolean

    ' panel texts
    Private panelmanuf As String
    Private panelmodel As String
    Private leds As Sydelin.Amplifier.Leds
    Private led_bound As Rectangle
    Private led_bound1 As Rectangle

    'new led cols
#End Region
End Class
