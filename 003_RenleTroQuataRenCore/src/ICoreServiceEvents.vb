' Callback contract named by ICoreService for pushing tag reads and load-status changes to
' clients; each operation is one-way, so the service gets no reply.
Option Strict On
Option Explicit On

Imports System.ServiceModel

Public Interface ICoreServiceEvents

    <OperationContract(IsOneWay:=True)>
    Sub placeholder()

    <OperationContract(IsOneWay:=True)>
    Sub RFIDTagRead(ByVal RFIDTagRead_Info As RFIDTagReadInfo)

    <OperationContract(IsOneWay:=True)>
    Sub LoadStatusChanged(ByVal NewLoadStatus As LoadStatus)

End Interface
