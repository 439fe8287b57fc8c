' Stand-in for the Windows Event Viewer (eventvwr), which SelsaVia starts from System > Event
' Viewer. It is not the Event Viewer: a plain window that lists the entries of the "SelsaViaLog"
' event log (Mono's file-based log that MONO_EVENTLOG_TYPE points at), newest first.
Module EventViewerStandIn

    Sub Main()
        Dim Viewer As New Form With {.Text = "Event Viewer - SelsaViaLog", .Width = 900, .Height = 500}
        Dim List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        List.Columns.Add("Type", 100)
        List.Columns.Add("Date/Time", 160)
        List.Columns.Add("Message", 620)
        Using Log As New Diagnostics.EventLog("SelsaViaLog")
            For i As Integer = Log.Entries.Count - 1 To 0 Step -1
                Dim Entry As Diagnostics.EventLogEntry = Log.Entries(i)
                List.Items.Add(New ListViewItem({Entry.EntryType.ToString(), Entry.TimeGenerated.ToString(), Entry.Message}))
            Next
        End Using
        Viewer.Controls.Add(List)
        Application.Run(Viewer)
    End Sub

End Module
