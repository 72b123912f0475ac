' Fills the collection with the PCDVersionView objects the StarterViewModel supplies, in their
' given order. It then marks the entry that matches the view model's selected version. Any
' exception is shown to the user instead of being passed on.
Imports System.Windows

Imports Common

Imports Common.MTObservableCollection

Imports Starter.Common

Public Class PCDVersionsView
Inherits MTObservableCollection(Of PCDVersionView)

    '-> VM vom Starter-Fenster
    Dim StarterViewModel As StarterViewModel

#Region "Constructor"

    ''' <summary>
    ''' Default-Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal _StarterViewModel As StarterViewModel)

        ' The identification string is used only as the caption of the error box.
        Dim methodIdentification As String = String.Format("{0} - Sub New()", GetType(PCDVersionsView).Name)

        Try
            '-> VM übernehmen
            StarterViewModel = _StarterViewModel

            '-> PCDVersionView-Objekte hinzufügen
            Dim PCDVersionViewList = StarterViewModel.GetPCDVersionViewList()
            For Each versionView As PCDVersionView In PCDVersionViewList
                Me.Add(versionView)
            Next

            '-> SelectedPCDVersionView setzen
            Dim selectedPCDVersionIndex As Integer = StarterViewModel.PCDVersions.IndexOf(StarterViewModel.SelectedPCDVersion)
            ' The index comes from PCDVersions but is applied to this collection. The chosen entry
            ' is therefore correct only while both lists have the same order.
            SelectedPCDVersionView = Me(selectedPCDVersionIndex)

        Catch ex As Exception
            ' After the warning the constructor returns normally, so the list may be partly filled
            ' and SelectedPCDVersionView unset.
            MessageBox.Show(ex.Message, methodIdentification, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

#End Region

#Region "Properties"

    Public Property SelectedPCDVersionView As PCDVersionView

#End Region


End Class
