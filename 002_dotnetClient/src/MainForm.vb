' A form drives a vpClient Main object. Each button passes text from a combo or text box to one
' client call and shows the returned status. Requests decode the returned bytes in the chosen
' format before display. Advise data arrives through the advise event and is decoded into a shared
' field, which a timer copies to the screen, so the event handler never touches a control. The
' client is created in the Load handler.
Imports vpClient
Public Class MainForm
    Delegate Sub doUIThread(ByVal s As String)
    Private WithEvents vp As Main
    Dim adviseResult As String
    Private Sub connectB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles connectB.Click
        statusT.Text = vp.connect()
    End Sub

    Private Sub disconnectB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disconnectB.Click
        statusT.Text = vp.disconnect()
    End Sub

    Private Sub executeB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles executeB.Click
        statusT.Text = vp.execute(executeC.Text)
    End Sub

    Private Sub requestB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles requestB.Click
        ' Val reads only the leading number, so "12x" gives 12 and text with no number gives
        ' format 0.
        Dim format As Integer = CInt(Val(requestformat.Text))
        Dim b() As Byte = vp.request(requestC.Text, format)
        resultT.Text = vp.decode(b, format)
        ' Request returns bytes rather than a status, so the status is fetched separately after
        ' decoding.
        statusT.Text = vp.getlastStatus()
    End Sub

    Private Sub pokeB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pokeB.Click
        statusT.Text = vp.poke(pokeC.Text, pokeDataT.Text)
    End Sub

    Private Sub startAdviseB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startAdviseB.Click
        statusT.Text = vp.startAdvise(adviseC.Text, CInt(Val(AdviseFormatT.Text)))
    End Sub

    Private Sub stopAdvise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stopAdvise.Click
        statusT.Text = vp.stopAdvise(adviseC.Text, CInt(Val(AdviseFormatT.Text)))
    End Sub

    ' Asynchronous callback
    Private Sub doAdvise(ByVal b() As Byte, ByVal format As Integer) Handles vp.advise
        ' Holds only the latest value; several events between timer ticks overwrite each other,
        ' and only the last is shown.
        adviseResult = vp.decode(b, format)
    End Sub

    Private Sub AdviseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdviseTimer.Tick
        ' Copies whatever the advise handler stored last, even if it has not changed since the
        ' previous tick.
        AdviseT.Text = adviseResult
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        vp = New Main()
        ' Climbs three folders above the startup folder to reach sample.spin, and the load command
        ' below uses it.
        Dim src As String = Application.StartupPath & "\..\..\..\sample.spin"
        ' Setup the data into the combo boxes... not a requirement on integration, just setting up the sample for fun...
        executeC.Items.AddRange("connect disconnect".Split())
        executeC.Items.Add("link(n,myserver|get!n)")
        executeC.Items.AddRange("unlink unadvise".Split())
        executeC.Items.Add("load(" & src & ")")

        requestC.Items.Add("list")
        requestC.Items.Add("detail(n)")
        requestC.Items.AddRange("n m n_m".Split())
        requestC.Items.AddRange("$spacer $update".Split())

        pokeC.Items.AddRange("m n $spacer $update".Split())
        adviseC.Items.AddRange("n m n_m rise_n_5000_n_m".Split())
        ' Starting each combo at its first entry gives every button a default command.
        adviseC.SelectedIndex = 0
        executeC.SelectedIndex = 0
        requestC.SelectedIndex = 0
        pokeC.SelectedIndex = 0

    End Sub
End Class
