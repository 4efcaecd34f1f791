Module ButtonActions
	''' <summary>
	''' The QR-Symbol command: asks for a point on the active sheet, and once it is clicked opens
	''' the dialog that places the symbol there.
	''' </summary>
	Public Sub Button1_Execute()
		Dim getPoint As New clsGetPoint(Sub()
		                                    Using form As New InvForm
		                                        form.ShowDialog()
		                                    End Using
		                                End Sub)
	End Sub
End Module
