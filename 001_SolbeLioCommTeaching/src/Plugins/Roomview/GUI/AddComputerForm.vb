' Lets the user pick a computer to add. On load it empties the plugin's list of authorized but not
' added PCs, then sends an authorization get request to this machine's first resolved address on
' the auth port. Each AuthedPCsChanged event rebuilds the list box from that plugin list.
' Selecting an entry copies its host and port into the input fields, and double-clicking a
' selected entry closes the dialog with OK.
Option Explicit On
Option Strict On

Imports SolbeLio.CommTeaching.Engine
Imports SolbeLio.CommTeaching.Engine.Networking
Imports System.Net

Namespace Plugins.Roomview.GUI

    Partial Friend NotInheritable Class AddComputerForm

        ''' <summary>
        ''' Holds the ConnectionInfo objects in the same order as the lstPCs items, so a list index
        ''' also indexes this list.
        ''' </summary>
        Private InfoList As ArrayList

        Private WithEvents RV As RoomviewPlugin

        Public Sub New(ByVal RVP As RoomviewPlugin)
            MyBase.New()

            'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

            InfoList = New ArrayList

            RV = RVP
            Me.numPort.Value = PortServant.StandardPort

        End Sub

        Private Sub AddComputerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            Dim PCName As String = System.Windows.Forms.SystemInformation.ComputerName
            RV.AuthedButNotAddedPCs.Clear()
            Dim AddressList As IPAddress() = DNS.GetHostByName(PCName).AddressList
            ' Only the first resolved address is used; an empty address list throws here.
            Dim Address As IPAddress = AddressList(0)
            RV.MyAuthorizer.SendGetRequest(PCName, Address, PortServant.AuthPort)

        End Sub

        Private Sub lstPCs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPCs.SelectedIndexChanged

            If lstPCs.SelectedItem Is Nothing Then Exit Sub

            Dim CI As ConnectionInfo = CType(InfoList(lstPCs.SelectedIndex), ConnectionInfo)
            Me.txtNet.Text = CI.Host
            Me.numPort.Value = CI.Port

        End Sub

        Private Sub lstPCs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPCs.DoubleClick

            If lstPCs.SelectedItem Is Nothing Then Exit Sub

            Me.DialogResult = DialogResult.OK

        End Sub

        Private Sub RV_AuthedPCsChanged() Handles RV.AuthedPCsChanged

            lstPCs.BeginUpdate()
            lstPCs.Items.Clear()
            ' Both lists are cleared and refilled together so their indices stay aligned.
            InfoList.Clear()

            Dim CI As ConnectionInfo

            For Each CI In RV.AuthedButNotAddedPCs
                lstPCs.Items.Add(CI.Host)
                InfoList.Add(CI)
            Next

            lstPCs.EndUpdate()

        End Sub

    End Class

End Namespace
