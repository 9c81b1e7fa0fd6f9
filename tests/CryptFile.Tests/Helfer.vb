<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Beantwortet die nächsten modalen Fenster (MsgBox, Dateidialog) der Reihe nach, während die
''' aufgerufene Methode in deren Nachrichtenschleife wartet.
''' </summary>
Friend Class Dialog_antworten
    Implements IDisposable

    ''' <summary>
    ''' A WinForms Timer ticks on the UI thread, and a modal dialog keeps pumping that thread's
    ''' messages, so the ticks still run while the called method waits.
    ''' </summary>
    Private ReadOnly xtimer As New Timer With {.Interval = 100}
    Private ReadOnly xaktionen As Queue(Of Action(Of Form))
    ''' <summary>
    ''' Remembers the form last answered, so a window that is still closing is not given the next
    ''' action.
    ''' </summary>
    Private xletztes As Form

    Sub New(ParamArray aktionen As Action(Of Form)())
        xaktionen = New Queue(Of Action(Of Form))(aktionen)
        AddHandler xtimer.Tick, AddressOf timer_tick
        xtimer.Start()
    End Sub

    Shared Function mit(ParamArray ergebnisse As DialogResult()) As Dialog_antworten
        ' Setting DialogResult on a modal form closes it with that result.
        Return New Dialog_antworten(ergebnisse.Select(Function(e) New Action(Of Form)(Sub(frm) frm.DialogResult = e)).ToArray())
    End Function

    Private Sub timer_tick(sender As Object, e As EventArgs)
        For Each frm As Form In Application.OpenForms
            ' At most one action per tick, given to the first modal form not yet answered.
            If frm.Modal AndAlso frm IsNot xletztes AndAlso xaktionen.Count > 0 Then
                xletztes = frm
                xaktionen.Dequeue()(frm)
                Exit For
            End If
        Next
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' Stops the timer; any actions left in the queue are dropped.
        xtimer.Dispose()
    End Sub
End Class

Friend Module Helfer
    Function temp_verzeichnis() As String
        ' A GUID makes the folder unique. The trailing separator lets callers append file names
        ' directly.
        Dim xverz As String = Path.Combine(Path.GetTempPath(), "crypt_test_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(xverz)
        Return xverz
    End Function

    Sub form_setzen(datei As String, key As String, iv As String, utf16 As Boolean, specialversion As String)
        f.datei.Text = datei
        f.crypt_key.Text = key
        f.crypt_IV.Text = iv
        f.crypt_utf16.Checked = utf16
        ' specialversion is kept in a global variable, not on the form.
        vspecialversion = specialversion
    End Sub

    '-- INI-Datei, wie start_01 sie sucht
    Function ini_datei() As String
        Return Class_h.programm_verzeichnis() & Class_h.programm_datei() & ".ini"
    End Function
End Module
