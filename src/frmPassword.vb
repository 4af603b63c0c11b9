''' <summary>
''' Modal dialog that puts a text value into TextBox1 and returns the edited text only when the user
''' confirms, either with Button1 or the Enter key. LoadTheForm clears mOk, blocks on ShowDialog,
''' then reads mOk, which only Button1_Click sets true before closing.
''' </summary>
Public Class frmPassword
    Private msModuleName As String = "frmPassword"
    Private mOk As Boolean = False
    Public Function LoadTheForm(ByRef sText As String, CallingForm As Form) As Boolean
        'return bOK the user ned to hit OK button
        Dim bOk As Boolean = False
        Try

            ' Reset on each call so a confirmation from an earlier showing of this same instance
            ' cannot carry over.
            mOk = False
            TextBox1.Text = sText
            Me.ShowDialog(CallingForm)
            If (mOk = True) Then
                bOk = True
                ' sText is ByRef, so the caller's variable changes only on confirmation; closing
                ' the window any other way leaves it untouched.
                sText = TextBox1.Text
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", ex.Message, Erl())
        End Try
        Return bOk

    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mOk = True
        Me.Close()

    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                e.SuppressKeyPress = True
                ' Reuses the OK path; suppressing the key press keeps the Enter from reaching the
                ' text box.
                Call Button1_Click(sender:=Nothing, e:=Nothing)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TextBox1_KeyDown", ex.Message, Erl())
        End Try
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
