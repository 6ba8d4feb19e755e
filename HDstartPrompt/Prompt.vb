' Shows HDstart's update prompt as the program that announces an update would: 是 quits the host and
' starts HD.exe beside HDstart.dll, 否 closes the prompt.
Module Prompt
    <STAThread>
    Sub Main()
        Application.Run(New HDstart.Form1())
    End Sub
End Module
