''' <summary>
''' Hosts the home button on a form and prints what its ReDraw event reports when it is clicked.
''' </summary>
Module Program

    Sub Main()
        Dim form As New Form With {.Text = "HomeButton example", .Width = 200, .Height = 150}
        Dim home As New HomeButton.HomeButton With {.Location = New Drawing.Point(40, 30)}
        AddHandler home.ReDraw, Sub(view) Console.WriteLine("ReDraw: " & view.ToString())
        form.Controls.Add(home)
        Application.Run(form)
    End Sub

End Module
