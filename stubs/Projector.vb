Imports System.IO

' Stand-in for the projector (a device, not to be had here). It keeps what it receives in files in
' a folder under the temp folder, so a run can be checked: logo.bin with the logo data, logo.txt
' with its width, height and run-length flag, and password.txt with the logo password.
Public Class Projector

    Public Shared ReadOnly Property Folder() As String
        Get
            Return Path.Combine(Path.GetTempPath(), "VirtualRemoteToolProjector")
        End Get
    End Property

    Public Function SendLogo(ByVal data As Byte(), ByVal width As Long, ByVal height As Long, _
                             ByVal runLength As Boolean) As Boolean
        Directory.CreateDirectory(Folder)
        File.WriteAllBytes(Path.Combine(Folder, "logo.bin"), data)
        File.WriteAllText(Path.Combine(Folder, "logo.txt"), _
                          String.Format("width={0}{3}height={1}{3}runlength={2}{3}", width, height, runLength, vbLf))
        Return True
    End Function

    Public Function SetLogoPassword(ByVal password As String) As Boolean
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "password.txt"), password)
        Return True
    End Function

End Class
