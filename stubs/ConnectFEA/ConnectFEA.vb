' Stand-in for the main ConnectFEA application, which is not here: it only opens an empty window
' with that title, so that the updater's restart can be seen.
Module ConnectFEA
    Sub Main()
        Application.Run(New Form With {.Text = "ConnectFEA"})
    End Sub
End Module
