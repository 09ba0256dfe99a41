''' <summary>
''' Enables visual styles, then runs MainForm until the form closes.
''' </summary>
Module Program
    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New MainForm())
    End Sub
End Module
