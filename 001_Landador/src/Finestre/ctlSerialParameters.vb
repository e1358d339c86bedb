' A user control for editing serial port settings (baud rate, data bits, stop bits and parity)
' through four combo boxes. Assigning SerialParameters pushes an object's values into the combos.
' ControlToClass copies the current selections back into a caller-supplied object. Every selection
' change is re-raised as TextChanged so the host can react.
Imports Landador.Driver
Imports Landador.DriverIO
Imports Landador.Utility
Imports System.ComponentModel


Namespace Finestre
Public Class ctlSerialParameters

#Region "Costructor"

	Public Sub New()

		' Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()

		' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
		If Application2.LanguageSetup IsNot Nothing Then
			ResourceDataLoader.Bind(Me.cmbBaudrate, Application2.LanguageSetup.dt_BaudRate)
			ResourceDataLoader.Bind(Me.cmbParità, Application2.LanguageSetup.dt_Parity)

			Me.cmbDataBits.Items.Add("7")
			Me.cmbDataBits.Items.Add("8")

			Me.cmbStopBits.Items.Add(Costanti.One)
			Me.cmbStopBits.Items.Add(Costanti.Two)
		End If


	End Sub

#End Region

#Region "Properties"

	Private _sp As SerialParameters
	<Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Property SerialParameters() As SerialParameters
		Get
			Return Me._sp
		End Get
		Set(ByVal value As SerialParameters)
			Me._sp = value
			If Me._sp Is Nothing = False Then
				With Me._sp
					Me.cmbBaudrate.SelectedItem = .BaudRate.ToString
					Me.cmbDataBits.SelectedItem = .DataBits.ToString
					' Any stop-bit value other than One is shown as Two.
					If .StopBits = StopBitEnum.One Then
						Me.cmbStopBits.SelectedItem = Costanti.One
					Else
						Me.cmbStopBits.SelectedItem = Costanti.Two
					End If
					' Parity is matched by position, so the parity table's row order must follow
					' the numeric order of ParityEnum; ControlToClass relies on the same mapping.
					Me.cmbParità.SelectedIndex = .Parity
				End With
			End If
		End Set
	End Property

	<Browsable(True), Localizable(True), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
	Overrides Property Text() As String
		Get
			' The control's caption lives on the group box.
			Return Me.gbSerialParameters.Text
		End Get
		Set(ByVal value As String)
			Me.gbSerialParameters.Text = value
		End Set
	End Property

	Sub ControlToClass(ByVal sp As Landador.Driver.SerialParameters)
		Dim StopBits As StopBitEnum
		If CStr(Me.cmbStopBits.SelectedItem) = Costanti.One Then
			StopBits = StopBitEnum.One
		Else
			StopBits = StopBitEnum.Two
		End If
		With sp
			.BaudRate = CInt(Me.cmbBaudrate.SelectedItem)
			.DataBits = CType(Me.cmbDataBits.SelectedItem, Integer)
			.StopBits = StopBits
			.Parity = CType(Me.cmbParità.SelectedIndex, ParityEnum)
		End With
	End Sub

	''' <summary>
	''' A change in any of the four combos is reported as one TextChanged event.
	''' </summary>
	Private Sub ctlSerialParameters_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParità.SelectedIndexChanged, cmbStopBits.SelectedIndexChanged, cmbDataBits.SelectedIndexChanged, cmbBaudrate.SelectedIndexChanged
		Me.OnTextChanged(EventArgs.Empty)
	End Sub

	Property ModeA() As Boolean
		Get
			Return Me.cmbBaudrate.Enabled = False
		End Get
		Set(ByVal value As Boolean)
			Me.cmbBaudrate.Enabled = Not value
			If value = True Then
				' In mode A, baud rate is locked to the first list entry.
				Me.cmbBaudrate.SelectedIndex = 0
			End If
		End Set
	End Property

#End Region


End Class
End Namespace
