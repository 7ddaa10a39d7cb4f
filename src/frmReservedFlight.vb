''' <summary>
''' Tells the user that the template mission uses a human slot (flight number 30 or more) that is
''' not the host's flight. The caller (modMissionAnalyzer.6.vb) then stops the initialization and
''' flushes the database.
''' </summary>
Public Class frmReservedFlight
    Inherits frmPRIBEDOR

    ''' <summary>
    ''' Like basMess.MessageBox it shows only when the program runs for a user
    ''' (basLog.RunBy_User); other runs pass on without waiting.
    ''' </summary>
    Public Sub ReservedFlight(ByVal strMissionName As String, ByVal strFlightName As String)
        If basLog.RunBy <> basLog.RunBy_User Then Exit Sub
        Me.Text = basCfg.LIB_TITLE_MSGBOX & " - Reserved Flight"
        PRIBEDOR("The mission " & strMissionName & " uses the flight " & strFlightName & "." & vbNewLine & vbNewLine & _
                 "Flights numbered 30 and above are reserved for human pilots; only the host's flight may use one " & _
                 "before the campaign is initialized." & vbNewLine & vbNewLine & _
                 "The initialization stops and the database is flushed. Renumber the flight in the template " & _
                 "mission and initialize again.")
    End Sub

End Class
