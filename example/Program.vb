' The host's part: a form holding an OzCalendar docked to fill it.
Module Program
    Sub Main()
        Dim Frm As New Form
        Frm.Text = "OzCalendar"
        Frm.ClientSize = New System.Drawing.Size(456, 392)
        Frm.Controls.Add(New OzCalendar.OzCalendar With {.Dock = DockStyle.Fill})
        Application.Run(Frm)
    End Sub
End Module
