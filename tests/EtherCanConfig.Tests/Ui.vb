' Drives the program's forms as a user would: joins the connect dialog and the main form as
' Sub main does, picks tree nodes and rows, and answers message boxes and file dialogs.
Public Module Ui
    Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' The texts of the message boxes that the last Answer call closed.
    Public Shown As New List(Of String)

    ' The connect dialog's choice of model (its list index) and address, then a shown FrmCANet,
    ' whose Load connects.
    Public Function Connect(ByVal model As Integer, ByVal address As String) As FrmCANet
        Dim dlg As New dlgConnect()
        dlg.Show()
        dlg.cmbDeviceType.SelectedIndex = model
        Dim parts() As String = address.Split("."c)
        dlg.txtIPAddr1.Text = parts(0)
        dlg.txtIPAddr2.Text = parts(1)
        dlg.txtIPAddr3.Text = parts(2)
        dlg.txtIPAddr4.Text = parts(3)
        dlg.OK_Button.PerformClick()
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        gDeviceIP = dlg.ipAddress
        Dim form As New FrmCANet()
        Answer(Sub() form.Show())
        Return form
    End Function

    ' Runs the action while a timer closes each message box it opens, keeping the texts in Shown,
    ' and types fileName into each file dialog it opens.
    Public Sub Answer(ByVal action As Action, Optional ByVal fileName As String = Nothing)
        Shown.Clear()
        Dim timer As New Timer()
        timer.Interval = 50
        AddHandler timer.Tick, Sub() AnswerOpenForms(fileName)
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
    End Sub

    Private Sub AnswerOpenForms(ByVal fileName As String)
        Dim forms(Application.OpenForms.Count - 1) As Form
        CType(Application.OpenForms, ICollection).CopyTo(forms, 0)
        For Each f As Form In forms
            Select Case f.GetType().Name
                Case "MessageBoxForm"
                    Shown.Add(CStr(f.GetType().GetField("msgbox_text", Hidden).GetValue(f)))
                    f.DialogResult = DialogResult.OK
                Case "DialogForm"
                    Dim dialog As FileDialog = CType(f.GetType().GetField("owner", Hidden).GetValue(f), FileDialog)
                    CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox).Text = fileName
                    CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dialog), Button).PerformClick()
            End Select
        Next
    End Sub

    Public Sub Click(ByVal button As Button, Optional ByVal fileName As String = Nothing)
        Answer(Sub() button.PerformClick(), fileName)
    End Sub

    Public Sub PickNode(ByVal form As FrmCANet, ByVal text As String)
        For Each node As TreeNode In form.TreeViewDevices.Nodes("1").Nodes
            If node.Text = text Then form.TreeViewDevices.SelectedNode = node
        Next
        Assert.Equal(text, form.TreeViewDevices.SelectedNode.Text)
    End Sub

    Public Sub PickRow(ByVal list As ListView, ByVal name As String)
        list.SelectedItems.Clear()
        list.Items(name).Selected = True
    End Sub

    ' Picks the row of the tree node's list and types the value into the edit box.
    Public Sub Edit(ByVal form As FrmCANet, ByVal node As String, ByVal list As ListView, ByVal row As String, ByVal value As String)
        PickNode(form, node)
        PickRow(list, row)
        form.txtComEdit.Text = value
    End Sub

    Public Function Values(ByVal list As ListView) As String()
        Dim texts(list.Items.Count - 1) As String
        For i As Integer = 0 To texts.Length - 1
            texts(i) = list.Items(i).SubItems(1).Text
        Next
        Return texts
    End Function

    ' The 8 bytes of a filter in the form's CAN settings (channel 0 is CAN1).
    Public Function FilterBytes(ByVal form As FrmCANet, ByVal ch As Integer, ByVal index As Integer) As Byte()
        Dim sets As Array = CType(GetType(FrmCANet).GetField("gCANSet", Hidden).GetValue(form), Array)
        Dim canSet As Object = sets.GetValue(ch)
        Dim filters As Array = CType(canSet.GetType().GetField("CanFilter").GetValue(canSet), Array)
        Dim filter As Object = filters.GetValue(index)
        Return CType(filter.GetType().GetField("mBuf").GetValue(filter), Byte())
    End Function

    ' An address as the program shows it: Str puts a space before each part.
    Public Function Spaced(ByVal address As String) As String
        Return " " & address.Replace(".", ". ")
    End Function

    ' The rows of the filter list, one text per row: mode, start ID, end ID.
    Public Function FilterRows(ByVal form As FrmCANet) As String()
        Dim rows(form.lvFilter_V3.Items.Count - 1) As String
        For i As Integer = 0 To rows.Length - 1
            Dim item As ListViewItem = form.lvFilter_V3.Items(i)
            rows(i) = item.SubItems(0).Text & " " & item.SubItems(1).Text & " " & item.SubItems(2).Text
        Next
        Return rows
    End Function
End Module
