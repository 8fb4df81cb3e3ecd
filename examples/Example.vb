Imports System.Windows.Forms

' A host for the control: a form it fills, one Refresh once the form is shown, and the XML on standard output.
Module Example
	Sub Main()
		Dim form As New Form With {.Text = "AppAnalyse example"}
		Dim control As New Remote.AppAnalyse With {.Dock = DockStyle.Fill}
		form.Controls.Add(control)
		AddHandler form.Shown, Sub()
			control.Refresh()
			Console.WriteLine(control.XmlObject.xml)
		End Sub
		Application.Run(form)
	End Sub
End Module
