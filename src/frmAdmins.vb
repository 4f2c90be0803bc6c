''' <summary>
''' Keeps a list of admin entries shown in a list box and stored in steams.ini in the current
''' directory. Load fills the list from the file, Add and Remove edit only the list, and nothing
''' reaches the file until Save rewrites it.
''' </summary>
Public Class frmAdmins

    ''' <summary>
    ''' Each line of the file becomes one entry. Any error, such as a missing file, is swallowed, so
    ''' the list may be empty or only partly filled.
    ''' </summary>
    Private Sub frmAdmins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Path As String = Environment.CurrentDirectory
            Dim sr As New System.IO.StreamReader(Path & "\steams.ini")
            Do Until sr.EndOfStream = True
                LBAdmins.Items.Add(sr.ReadLine)
            Loop
            sr.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim Path As String = Environment.CurrentDirectory
        ' Overwrites steams.ini in the current directory, the file Load reads.
        Dim sw As New System.IO.StreamWriter(Path & "\steams.ini")
        ' A line break follows every entry but the last: three entries give two breaks, and an
        ' empty list writes an empty file.
        For i As Integer = 0 To LBAdmins.Items.Count - 1
            If i <> LBAdmins.Items.Count - 1 Then
                sw.WriteLine(LBAdmins.Items(i))
            Else
                sw.Write(LBAdmins.Items(i))
            End If
        Next
        sw.Close()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        ' SelectedIndex is -1 when nothing is selected, so no prompt appears.
        If LBAdmins.SelectedIndex <> -1 Then
            If MsgBox(CStr(LBAdmins.SelectedItems.Count) & " admins will be removed." & vbNewLine & "Do you want to continue?", MsgBoxStyle.YesNo, "Admins") = MsgBoxResult.Yes Then
                For i As Integer = 0 To LBAdmins.SelectedItems.Count - 1
                    ' For reads SelectedItems.Count once; each pass removes the first
                    ' still-selected item, so every selected admin goes.
                    LBAdmins.Items.Remove(LBAdmins.SelectedItem)
                Next
            End If

        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim Name As String = Trim(InputBox("Name", "Add Admin"))
        ' A cancelled InputBox returns an empty string, so cancelling the ID prompt adds nothing.
        Dim SteamID As String = Trim(InputBox("Steam ID", "Add Admin"))
        ' Only the Steam ID is required; an empty name still gives " - ID".
        If Len(SteamID) <> 0 Then
            LBAdmins.Items.Add(Name & " - " & SteamID)
        End If

    End Sub
End Class
