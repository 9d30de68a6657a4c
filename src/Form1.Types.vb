Imports System.Drawing.Font
Imports System.Drawing.FontStyle
Imports NationalInstruments
Imports NationalInstruments.NI4882
Imports Sydelin

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Options for amplifier mode.
    Private Enum AmpModeEnum
        MODE_MANUAL   ' Amplifier in complete hardware control
        MODE_TEXT     ' Somehow given text queries to send
        MODE_PANEL
    End Enum

    Public Delegate Function NotifyServiceRequest(ByVal status As String) As Object
    Public Delegate Function DelegateFunc() As String

    Private Delegate Function AmpQuery() As String

#Region " Amplifier Queries "

    ' Structure holding amplifier queries.  Should match
    ' AmpQueries structure in the Web Service exactly.
    Partial Private Structure Query

        Public Function Update(ByVal amp As Amplifier) As Boolean
            If Not enabled Then Return True
            Dim result As String
            ' The source is chosen in this order: queryfunc, then the typed text in in_text (only
            ' when out_text is also set), then querystring.
            If queryfunc IsNot Nothing Then
                result = queryfunc()
            ElseIf (out_text IsNot Nothing) And (in_text IsNot Nothing) Then
                ' An empty entry sends nothing and clears out_text.
                If in_text.Text = "" Then
                    result = ""
                Else
                    result = amp.Query(in_text.Text)
                End If
            Else
                result = amp.Query(querystring)
            End If
            ' Interpret the result.
            If result.StartsWith("Error:") Then
                If result.StartsWith("Error: UNRECOGNISED COMMAND") Then
                    ' This error means the amp doesn't recognize this command.
                    ' Turn this off to stop it from being sent again.
                    enabled = False
                    Return True
                Else
                    ' Any other error, fail and let the caller restart
                    ' communications.
                    Return False
                End If
            End If
            ' Only the first non-null output is written, in the order text, checkbox, lamps.
            If out_text IsNot Nothing Then
                out_text.Text = result
            ElseIf out_check IsNot Nothing Then
                ' Determine if it was a one-bit or two-bit value.
                If result = "0" Then
                    out_check.Checked = False
                    out_check.Enabled = True
                ElseIf result = "1" Then
                    out_check.Checked = True
                    out_check.Enabled = True
                Else
                    ' A reply other than "0" or "1" greys the box out and leaves its Checked state
                    ' as it was.
                    out_check.Enabled = False
                End If
            ElseIf out_pict IsNot Nothing Then
                AutoLeds_Update(result, out_vars)
                out_pict.Invalidate()
            End If
            Return True
        End Function

    End Structure

#End Region ' Amplifier Queries

End Class
