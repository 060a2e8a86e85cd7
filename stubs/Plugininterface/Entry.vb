' Stand-in for the host program's plug-in interface: the Plugininterface.Entry that the CNC host
' hands to a plug-in, with only the members that UCCNC_USBLED calls. The host's profile is kept
' for real in an INI-style text file ([section], key=value); LED states and axis positions are
' the host's own state, set here by the host program (stubs/UCCNC).
Imports System.IO

Namespace Plugininterface
    Public Class Entry
        Private ReadOnly ProfilePath As String
        Private ReadOnly Profile As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly LitLEDs As New HashSet(Of Integer)  'Host LEDs that are on
        Public Xpos, Ypos, Zpos, Apos As Double             'Host axis positions
        Public JogDisabled As Boolean                       'Set by Disablejog

        Public Class Pluginproperties
            Public author As String
            Public pluginname As String
            Public pluginversion As String
        End Class

        Public Sub New(ByVal ProfilePath As String)
            Me.ProfilePath = ProfilePath
            If Not File.Exists(ProfilePath) Then Exit Sub
            Dim section As Dictionary(Of String, String) = Nothing
            For Each line As String In File.ReadAllLines(ProfilePath)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = GetSection(line.Substring(1, line.Length - 2))
                ElseIf section IsNot Nothing AndAlso line.Contains("=") Then
                    Dim eq As Integer = line.IndexOf("=")
                    section(line.Substring(0, eq)) = line.Substring(eq + 1)
                End If
            Next
        End Sub

        Private Function GetSection(ByVal name As String) As Dictionary(Of String, String)
            If Not Profile.ContainsKey(name) Then Profile(name) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Return Profile(name)
        End Function

        Public Function Readkey(ByVal section As String, ByVal key As String, ByVal defaultvalue As String) As String
            SyncLock Profile
                Dim value As String = Nothing
                If Profile.ContainsKey(section) AndAlso Profile(section).TryGetValue(key, value) Then Return value
                Return defaultvalue
            End SyncLock
        End Function

        Public Sub Writekey(ByVal section As String, ByVal key As String, ByVal value As String)
            SyncLock Profile
                GetSection(section)(key) = value
                Using w As New StreamWriter(ProfilePath)
                    For Each s In Profile
                        w.WriteLine("[" & s.Key & "]")
                        For Each kv In s.Value
                            w.WriteLine(kv.Key & "=" & kv.Value)
                        Next
                    Next
                End Using
            End SyncLock
        End Sub

        Public Function GetLED(ByVal number As Integer) As Boolean
            Return LitLEDs.Contains(number)
        End Function

        Public Function GetXpos() As Double
            Return Xpos
        End Function
        Public Function GetYpos() As Double
            Return Ypos
        End Function
        Public Function GetZpos() As Double
            Return Zpos
        End Function
        Public Function GetApos() As Double
            Return Apos
        End Function

        Public Sub Disablejog(ByVal disable As Boolean)
            JogDisabled = disable
        End Sub
    End Class
End Namespace
