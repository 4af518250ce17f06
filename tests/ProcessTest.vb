Imports System.Windows.Forms

Public Class ProcessTest
    Public Sub New()
        SetUpAsMain()
    End Sub

    ''' <summary>
    ''' No program here opens a workbook, so StartByFileName tells so and returns False. The test
    ''' closes that message itself.
    ''' </summary>
    <Fact>
    Public Sub FileWithoutProgramIsToldAndFails()
        Dim l_str_shown As String = Nothing
        Using l_timer As New Timer With {.Interval = 200}
            AddHandler l_timer.Tick,
                Sub()
                    For Each l_form As Form In Application.OpenForms.Cast(Of Form).ToList()
                        l_str_shown &= l_form.Text
                        l_form.Close()
                    Next
                End Sub
            l_timer.Start()
            Assert.False(New clsProcess().StartByFileName(CopyOf("RCMTemplate.xlsx")))
        End Using
        Assert.Equal(CG_SOX_PLUS_WARNING_DAILOG_TITLE, l_str_shown)
    End Sub
End Class
