''' <summary>
''' Turns on visual styles, then runs MainForm until it closes.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New MainForm())
    End Sub
End Module
