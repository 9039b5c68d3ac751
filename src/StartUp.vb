' Allows only one running instance by way of a named system mutex, then runs the main form until
' it closes and disposes it.
Imports System.Threading

Module StartUp
  
  Private _mutex As Mutex
  Private Const _MUTEXNAME As String = "OBDEDEX_VirtualRemoteTool"

  <STAThread()> _
  Public Sub Main()
    Dim createdNew As Boolean
    ' createdNew comes back False when another process already created this named mutex, so that
    ' launch exits without showing a window.
    _mutex = New Mutex(True, _MUTEXNAME, createdNew)
    If Not createdNew Then
      System.Console.WriteLine("多重起動！")
      Return
    End If
    System.Console.WriteLine("Welcome Virtual Remote Tool!")
    Application.EnableVisualStyles()
    Application.SetCompatibleTextRenderingDefault(False)
    Dim form As MainControlForm = New MainControlForm
    Application.Run(form)
    form.Dispose()
    System.Console.WriteLine("Goodby!")
  End Sub

End Module
