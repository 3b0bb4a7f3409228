''' <summary>
''' Shows the link manager as a host does. Arguments: revit or ms (which side opens it), the
''' model file, true when the model is new, and optionally the link file the model stores.
''' Prints each link path that the dialog reports and the action it closed with.
''' </summary>
Module Program

    Sub Main(args As String())
        Dim manager As New BelveVo.MSRvtLinkManager()
        manager.FromRevit = args(0).ToLower() = "revit"
        If manager.FromRevit Then
            manager.RevitFileName = args(1)
        Else
            manager.MSFileName = args(1)
        End If
        manager.NewFile = Boolean.Parse(args(2))
        AddHandler manager.SaveLinkInModelFile, Sub(path) Console.WriteLine("link saved in model: " & path)
        manager.LinkFileName = If(args.Length > 3, args(3), "")
        manager.ShowDialog()
        Console.WriteLine("action: " & manager.action.ToString())
        If manager.action = BelveVo.MSRvtLinkManager.Actions.ImportFiletoNewModel Then
            Console.WriteLine("exchange file: " & manager.StandaloneExchFile)
        End If
    End Sub

End Module
