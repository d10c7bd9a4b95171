Imports System.Collections.Generic
Imports NordeDor.ElviLio.Monitor
Imports NordeDor.Communication
Imports NordeDor.Common

''' <summary>
''' modCommService is the overload class for the communication between <see cref="modCreateService"/>
''' and the Model.  <see cref="modCreateService"/> should only call an implementations of the methods
''' defined here for communication with the rest of the application.  This way changes to the communication
''' with the rest of the application can be easily made here.
''' </summary>
Public Class CommService
    ''' <summary>
    ''' Get's a collection of app blocking <see cref="ProgramBlockPolicy"/> to be used for the shared plan.
    ''' </summary>
    Public Overridable Function GetSharedAppBlockPlans() As List(Of ProgramBlockPolicy)
        ' Each method resolves frmMonitor2.Instance at call time and throws if no instance exists.
        ' The methods are Overridable so a subclass can supply other sources.
        Return frmMonitor2.Instance.SharedAppBlockPlans
    End Function
    ''' <summary>
    ''' Get's the collection of <see cref="UrlWhitelistPolicy"/>s to be used as the shared plan.
    ''' </summary>
    ''' <returns>List of <see cref="UrlWhitelistPolicy"/></returns>
    Public Overridable Function GetSharedUrlPlans() As List(Of UrlWhitelistPolicy)
        Return frmMonitor2.Instance.SharedUrlPlans
    End Function
    ''' <summary>
    ''' Used to invoke a reload of the array of blocked URLs after a shared plan is removed.
    ''' </summary>
    Public Overridable Function GetReloadURLWhitelistSubItems() As Object
        ' This function has no Return, so callers always get Nothing. Only the reload side effect
        ' matters.
        frmMonitor2.Instance.ReloadURLWhitelistSubItems()
    End Function
    ''' <summary>
    ''' Get a reference to the singleton instance of frmMonitor2
    ''' </summary>
    ''' <returns>frmMonitor2 singleton instance</returns>
    Public Overridable Function GetFrmMonitor2Instance() As frmMonitor2
        Return frmMonitor2.Instance
    End Function

    ''' <summary>
    ''' Used to access a new instance of frmSetAppBlocking
    ''' </summary>
    ''' <returns>frmSetAppBlocking</returns>
    Public Overridable Function GetSetAppBlockingForm() As frmSetAppBlocking
        ' Every call builds a new form, and the caller owns it.
        Return New frmSetAppBlocking
    End Function

    Public Overridable Function GetNewMCRClass(nodeID As Guid, who As Integer, serv As MessageClass) As MCRClass
        ' The arguments are passed to MCRClass unchanged.
        Return New MCRClass(nodeID, who, serv)
    End Function
End Class
