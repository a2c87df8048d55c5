' Hosts ThumbViewer1 on a form and fills it with the image files named on the command line.
Module Example

    Sub Main(ByVal args As String())
        Dim form As New Form()
        Dim viewer As New ThumbViewer.ThumbViewer1()
        Dim clear As New Button()
        viewer.Dock = DockStyle.Fill
        clear.Text = "Clear"
        clear.Dock = DockStyle.Bottom
        AddHandler clear.Click, Sub(sender, e) viewer.ClearAll()
        form.Controls.Add(viewer)
        form.Controls.Add(clear)

        For i As Integer = 0 To args.Length - 1
            viewer.Add(args(i), Image.FromFile(args(i)))
            Console.WriteLine(args(i) & ": " & viewer.GetStatus(i))
        Next

        Application.Run(form)
    End Sub
End Module
