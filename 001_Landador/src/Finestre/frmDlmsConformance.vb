' Edits the service bits of a DLMS/COSEM Conformance in a dialog that shows only the checkboxes
' that fit the referencing type (SN or LN). On load the form disables the checkboxes of the other
' type, then LoadProperties copies the bits into the checkboxes. Any checkbox change goes through
' EventChecked to SettaEnabling, which marks the form as modified and enables Apply. Apply always
' saves, while OK saves only when something was changed. SaveProperties writes the checked bits
' for the active type and clears the bits of the other type.
Imports Landador.Driver.Cosem

Namespace Finestre
Public Class frmDlmsConformance

#Region "Members"
    ''' <summary>
    ''' Chooses which set of checkboxes is live (SN: Read/Write family, LN: Get/Set/Action family).
    ''' It is fixed for the life of the form.
    ''' </summary>
    Private m_referencing As ReferencingType
    ''' <summary>
    ''' The conformance read by LoadProperties and written by SaveProperties.
    ''' </summary>
    Private m_conformance As Conformance

    ' TRUE se modificato uno dei control 
    Private m_modificato As Boolean
    ' TRUE se ho effettuato la validazione dei dati in input
    Private m_validate As Boolean
    Private Validatore As New ErrorProvider
#End Region

#Region "Costructor"
    ''' <summary>
    ''' Both arguments are stored as given, and nothing is read from them until the Load event.
    ''' </summary>
    Public Sub New(ByVal referencing As ReferencingType, ByVal conformance As Conformance)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Copia le variabili
        m_referencing = referencing
        m_conformance = conformance

    End Sub
#End Region

    Private Sub frmDlmsConformance_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Sets the form icon from the application settings before any control is touched.
        Icon = AppSettingsModule.GetLogo_Ico()

        ' Tooltip texts come from resources, so the buttons follow the application language.
        ToolTipLocalizzaMessaggi()

        ' In SN mode every LN-only checkbox is greyed out, and the Else branch greys out the
        ' SN-only ones. MultipleReferencesCheckBox is left enabled in both modes because it is
        ' shared.
        If m_referencing = ReferencingType.SN Then
            Me.Attribute0SupportedWithSetCheckBox.Enabled = False
            Me.PriorityMgmtSupportedCheckBox.Enabled = False
            Me.chkAttribute0SupportedWithGet.Enabled = False
            Me.BlockTransferWithGetCheckBox.Enabled = False
            Me.BlockTransferWithSetCheckBox.Enabled = False
            Me.BlockTransferWithActionCheckBox.Enabled = False
            Me.GetCheckBox.Enabled = False
            Me.SetCheckBox.Enabled = False
            Me.ActionCheckBox.Enabled = False
            Me.chkEventNotification.Enabled = False
            Me.SelectiveAccessCheckBox.Enabled = False


        Else
            Me.ReadCheckBox.Enabled = False
            Me.WriteCheckBox.Enabled = False
            Me.UnconfirmedWriteCheckBox.Enabled = False
            Me.InformationReportCheckBox.Enabled = False
            Me.ParametrizedAccessCheckBox.Enabled = False

        End If
        ' carica le proprieta' di questo oggetto
        LoadProperties()
    End Sub

    Private Sub ToolTipLocalizzaMessaggi()

        ToolTipComponent.SetToolTip(OkButton, My.Resources.TestiCommon.btnOK)
        ToolTipComponent.SetToolTip(CancelButton, My.Resources.TestiCommon.btnAnnulla)
        ToolTipComponent.SetToolTip(btnHelp, My.Resources.TestiCommon.btnHelp)
        ToolTipComponent.SetToolTip(ApplyButton, My.Resources.TestiCommon.btnApplica)

    End Sub

    ''' <summary>
    ''' Appends " (Text, Text2)" to the control's existing tooltip, so a tooltip "Get" with "a" and
    ''' "b" becomes "Get (a, b)".
    ''' </summary>
    Private Sub ToolTipAppendControl(ByVal Control As System.Windows.Forms.Control, ByVal Text As String, ByVal Text2 As String)

        ToolTipComponent.SetToolTip(Control, ToolTipComponent.GetToolTip(Control) + " (" + Text + ", " + Text2 + ")")

    End Sub


    'Carica le proprieta'
    Private Sub LoadProperties()

        ' Reads through a local variable, and the branch below must mirror the one in
        ' SaveProperties so each bit lands on the same checkbox.
        Dim conformance As Conformance = m_conformance


        If m_referencing = ReferencingType.LN Then
            ' specifici di LN
            Me.Attribute0SupportedWithSetCheckBox.Checked = conformance.BitAttribute0SupportedWithSet
            Me.PriorityMgmtSupportedCheckBox.Checked = conformance.BitPriorityMgmtSupported
            Me.chkAttribute0SupportedWithGet.Checked = conformance.BitAttribute0SupportedWithGet
            Me.BlockTransferWithGetCheckBox.Checked = conformance.BitBlockTransferWithGet
            Me.BlockTransferWithSetCheckBox.Checked = conformance.BitBlockTransferWithSet
            Me.BlockTransferWithActionCheckBox.Checked = conformance.BitBlockTransferWithAction
            Me.GetCheckBox.Checked = conformance.BitGet
            Me.SetCheckBox.Checked = conformance.BitSet
            Me.ActionCheckBox.Checked = conformance.BitAction

            Me.chkEventNotification.Checked = conformance.BitEventNotification
            Me.SelectiveAccessCheckBox.Checked = conformance.BitSelectiveAccess
            ' Multiple references is loaded in both branches because it belongs to both
            ' referencing types.
            Me.MultipleReferencesCheckBox.Checked = conformance.BitMultipleReferences

        Else
            Me.ReadCheckBox.Checked = conformance.BitRead
            Me.WriteCheckBox.Checked = conformance.BitWrite
            Me.UnconfirmedWriteCheckBox.Checked = conformance.BitUnconfirmedWrite
            Me.InformationReportCheckBox.Checked = conformance.BitInformationReport
            Me.ParametrizedAccessCheckBox.Checked = conformance.BitParametrizedAccess

            Me.MultipleReferencesCheckBox.Checked = conformance.BitMultipleReferences

        End If

        ' Clears only the local variable, and m_conformance is left as it is.
        conformance = Nothing
        ' resetta il flag 'modificato'
        m_modificato = False
        ' abilita la pressione dei pulsanti che richiedono
        ' l'avvenuta verifica o modifica dei parametri

        Me.SettaEnabling(False)

    End Sub

    'Salva i valori
    Private Sub SaveProperties()


        ' This branch must stay in step with LoadProperties, because a bit saved from one checkbox
        ' is read back into the same checkbox next time.
        Dim conformance As Conformance = m_conformance

        If m_referencing = ReferencingType.LN Then

            conformance.BitAttribute0SupportedWithSet = Me.Attribute0SupportedWithSetCheckBox.Checked
            conformance.BitPriorityMgmtSupported = Me.PriorityMgmtSupportedCheckBox.Checked
            conformance.BitAttribute0SupportedWithGet = Me.chkAttribute0SupportedWithGet.Checked
            conformance.BitBlockTransferWithGet = Me.BlockTransferWithGetCheckBox.Checked
            conformance.BitBlockTransferWithSet = Me.BlockTransferWithSetCheckBox.Checked
            conformance.BitBlockTransferWithAction = Me.BlockTransferWithActionCheckBox.Checked
            conformance.BitGet = Me.GetCheckBox.Checked
            conformance.BitSet = Me.SetCheckBox.Checked
            conformance.BitAction = Me.ActionCheckBox.Checked
            conformance.BitEventNotification = Me.chkEventNotification.Checked
            conformance.BitSelectiveAccess = Me.SelectiveAccessCheckBox.Checked
            conformance.BitMultipleReferences = Me.MultipleReferencesCheckBox.Checked

            ' In LN mode the SN-only bits are forced off, so the conformance never mixes bits from
            ' both referencing types.
            conformance.BitRead = False
            conformance.BitWrite = False
            conformance.BitUnconfirmedWrite = False
            conformance.BitInformationReport = False
            conformance.BitParametrizedAccess = False

        Else

            conformance.BitRead = Me.ReadCheckBox.Checked
            conformance.BitWrite = Me.WriteCheckBox.Checked
            conformance.BitUnconfirmedWrite = Me.UnconfirmedWriteCheckBox.Checked
            conformance.BitInformationReport = Me.InformationReportCheckBox.Checked
            conformance.BitParametrizedAccess = Me.ParametrizedAccessCheckBox.Checked
            conformance.BitMultipleReferences = Me.MultipleReferencesCheckBox.Checked

            ' The same rule in reverse: in SN mode every LN-only bit is cleared.
            conformance.BitAttribute0SupportedWithSet = False
            conformance.BitPriorityMgmtSupported = False
            conformance.BitAttribute0SupportedWithGet = False
            conformance.BitBlockTransferWithGet = False
            conformance.BitBlockTransferWithSet = False
            conformance.BitBlockTransferWithAction = False
            conformance.BitGet = False
            conformance.BitSet = False
            conformance.BitAction = False
            conformance.BitEventNotification = False
            conformance.BitSelectiveAccess = False

        End If

        conformance = Nothing
        ' After a save Apply is disabled again, but m_modificato is not reset, so Modificato still
        ' reports True.
        SettaEnabling(False)

    End Sub


    ''' <summary>
    ''' One handler for every conformance checkbox, including those disabled for the current mode.
    ''' It also fires while LoadProperties sets Checked, which is why LoadProperties resets
    ''' m_modificato afterwards.
    ''' </summary>
    Private Sub EventChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetCheckBox.CheckedChanged, ReadCheckBox.CheckedChanged, _
                                                                                                    WriteCheckBox.CheckedChanged, UnconfirmedWriteCheckBox.CheckedChanged, _
                                                                                                    Attribute0SupportedWithSetCheckBox.CheckedChanged, PriorityMgmtSupportedCheckBox.CheckedChanged, _
                                                                                                    BlockTransferWithSetCheckBox.CheckedChanged, chkAttribute0SupportedWithGet.CheckedChanged, _
                                                                                                    BlockTransferWithGetCheckBox.CheckedChanged, chkEventNotification.CheckedChanged, _
                                                                                                    SelectiveAccessCheckBox.CheckedChanged, _
                                                                                                    GetCheckBox.CheckedChanged, _
                                                                                                    ParametrizedAccessCheckBox.CheckedChanged, InformationReportCheckBox.CheckedChanged, MultipleReferencesCheckBox.CheckedChanged, _
                                                                                                    BlockTransferWithActionCheckBox.CheckedChanged, _
                                                                                                    ActionCheckBox.CheckedChanged
        ' abilita la pressione dei pulsanti che richiedono
        ' l'avvenuta verifica o modifica dei parametri
        SettaEnabling(True)


    End Sub


    'Enabling del pulsante Applica
    Private Sub SettaEnabling(Optional ByVal Val As Boolean = False)


        ' se e' stata fatta una comodifica allora set value
        If Val Then
            ' m_modificato is only ever raised here, and a False argument leaves it unchanged.
            m_modificato = Val
        End If

        ' The input is always treated as valid, so OK is always enabled and m_validate is always
        ' True.
        Dim valida As Boolean = True
        m_validate = valida
        ' abilita/disabilita tutta la form 
        Me.OkButton.Enabled = valida
        ' Apply is enabled only by a real change (Val True). Calls with False, from load and save,
        ' disable it.
        Me.ApplyButton.Enabled = valida And Val


    End Sub

    ' pressione del pulsante OK
    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' salva le properties e' stato modificato qualcosa
        ' e il risultato e' valido
        If m_modificato AndAlso m_validate Then
            ' Saves only when a checkbox changed after loading. Otherwise the conformance is left
            ' as loaded, but DialogResult is still OK.
            Me.SaveProperties()
        End If
        ' DialogResult is set before Close, so the caller of ShowDialog receives OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    'Pressione del pulstante Applica
    Private Sub Applica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        ' Saves without checking m_modificato, and Apply can only be pressed after a change
        ' because SettaEnabling keeps it disabled otherwise.
        Me.SaveProperties()
    End Sub

    ''' <summary>
    ''' Lets the caller learn after the dialog closes whether any checkbox was changed. It stays
    ''' True even if the change was already saved with Apply.
    ''' </summary>
    Public ReadOnly Property Modificato() As Boolean
        Get
            Return Me.m_modificato
        End Get
    End Property

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The help topic comes from the form's Tag, which must be set before Help is pressed,
        ' since ToString is called on it directly.
        Application2.HelpDocument.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub
End Class
End Namespace
