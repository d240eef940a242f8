' Stand-in for Windows Management Instrumentation (System.Management), a Windows service that
' Mono does not implement. It holds only what Module1.GetMACAddress calls, and answers
' Win32_NetworkAdapterConfiguration from this machine's network interfaces.
Imports System.Collections.Generic
Imports System.Net.NetworkInformation

Namespace System.Management

    Public Class ManagementClass
        Private ReadOnly chemin As String

        Public Sub New(ByVal path As String)
            chemin = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Dim objets As New List(Of ManagementObject)
            ' Any other class path gives an empty collection in this stub, whereas WMI returns
            ' that class's instances.
            If chemin = "Win32_NetworkAdapterConfiguration" Then
                For Each carte As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                    If carte.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                    Dim proprietes As New Dictionary(Of String, Object)
                    proprietes("IPEnabled") = carte.OperationalStatus = OperationalStatus.Up AndAlso
                        carte.GetIPProperties().UnicastAddresses.Count > 0
                    Dim octets As Byte() = carte.GetPhysicalAddress().GetAddressBytes()
                    proprietes("MacAddress") = String.Join(":", Array.ConvertAll(octets, Function(b) b.ToString("X2")))
                    objets.Add(New ManagementObject(proprietes))
                Next
            End If
            Return New ManagementObjectCollection(objets)
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable(Of ManagementObject)

        Private ReadOnly objets As List(Of ManagementObject)

        Friend Sub New(ByVal liste As List(Of ManagementObject))
            objets = liste
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
            Return objets.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return objets.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Implements IDisposable

        Private ReadOnly proprietes As Dictionary(Of String, Object)

        Friend Sub New(ByVal valeurs As Dictionary(Of String, Object))
            proprietes = valeurs
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                ' An unknown property name throws KeyNotFoundException in this stub, where
                ' System.Management throws ManagementException.
                Return proprietes(propertyName)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
