' Holds the form's construction and disposal, plus form-level brushes, pens, text format and
' boolean LED flag arrays. The constructor runs the designer's InitializeComponent. Dispose
' releases the designer component container first and then calls FormDispose, and the base
' disposal runs in every case.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Math
Imports System.Collections.Generic
Imports NationalInstruments
Imports NationalInstruments.NI4882

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose still runs if components.Dispose or FormDispose
        ' throws.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            ' FormDispose runs only on explicit disposal, not from finalization, and only after
            ' the component container is released.
            If disposing Then
                Me.FormDispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#End Region

#Region " Declarations "

    Dim ExitApp As Boolean = False
    Dim serPollTime As Integer = 0
    ''' <summary>
    ''' VB array sizes are upper bounds, so (8) gives nine flags, indices 0 to 8, and (5) gives six.
    ''' </summary>
    Dim AutoReadAmpGsiLedsCol1(8) As Boolean
    Dim AutoReadAmpGsiLedsCol2(8) As Boolean
    Dim AutoReadAmpGsiLedsCol3(5) As Boolean

#End Region

#Region " Definitions "

    Dim litbrush As New SolidBrush(Color.LightBlue)
    Dim unlitbrush As New SolidBrush(Color.Black)
    Dim panelink As New Pen(Brushes.Blue, 5.0F)

    Dim led_lit1 As New SolidBrush(Color.OrangeRed)
    Dim led_lit2 As New SolidBrush(Color.PapayaWhip)
    Dim led_unlit As New SolidBrush(Color.DarkRed)
    ''' <summary>
    ''' led_latches and led_current each hold 26 flags, indices 0 to 25.
    ''' </summary>
    Dim led_latches(25) As Boolean
    Dim led_current(25) As Boolean

    Dim paneltxtcol As Brush = SystemBrushes.WindowText
    ''' <summary>
    ''' DisplayFormatControl makes control characters in drawn text show as visible glyphs.
    ''' </summary>
    Dim paneltxtfmt As New StringFormat(StringFormatFlags.DisplayFormatControl)
    Dim paneltxtpen As New Pen(Brushes.Black, 1.0F)


    Dim led_gn_lit1 As New SolidBrush(Color.GreenYellow)
    Dim led_gn_lit2 As New SolidBrush(Color.Green)
    Dim led_yw_lit1 As New SolidBrush(Color.Yellow)
    Dim led_yw_lit2 As New SolidBrush(Color.Orange)
    Dim led_or_lit1 As New SolidBrush(Color.DarkOrange)
    Dim led_or_lit2 As New SolidBrush(Color.OrangeRed)
    Dim led_rd_lit1 As New SolidBrush(Color.Red)
    Dim led_rd_lit2 As New SolidBrush(Color.DarkRed)

    Dim led_unlit1 As New SolidBrush(Color.LightGray)
    Dim led_unlit2 As New SolidBrush(Color.Gray)
    Dim led_dark2 As New SolidBrush(Color.Gray)
    Dim led_dark1 As New SolidBrush(Color.DarkGray)

#End Region


End Class
