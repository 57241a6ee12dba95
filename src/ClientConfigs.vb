' Holds the client's connection choices as a serializable data contract: a list of configuration
' items, each with an optional internal and external address, plus a selected item id. Setting
' SelectedConfig looks the id up through FindItem, clears it when the item is missing or disabled,
' and raises SelectedConfigChanged. GetURL on an item turns its address records into URL strings
' through ClientConfigItemURL.GetUrl, which falls back to the defaults in Constants.
Imports System.Runtime.Serialization
Imports App.Network

<DataContract()>
Public Class ClientConfigs

    Private m_SelectedConfig As Guid
    Public Event SelectedConfigChanged As EventHandler(Of ClientConfigItem)

    Friend Sub New()
    End Sub

    <DataContract()>
    Public Class ClientConfigItem

        <DataMember()>
        Public Property Name As String
        <DataMember()>
        Public Property Id As Guid
        <DataMember()>
        Public Property Enabled As Boolean
        <DataMember()>
        Public Property InternURL As ClientConfigItemURL
        <DataMember()>
        Public Property ExternURL As ClientConfigItemURL

        Public Sub GetURL(ByVal protocolType As NetworkProtocolTypeEnum, ByRef urlInternal As String, ByRef urlExternal As String)

            If InternURL Is Nothing Then
                urlInternal = ClientConfigItemURL.Empty.GetUrl(protocolType)
            Else
                urlInternal = Me.InternURL.GetUrl(protocolType)
            End If

            If ExternURL Is Nothing Then
                urlExternal = Nothing
            Else
                urlExternal = Me.ExternURL.GetUrl(protocolType)
                If urlExternal = urlInternal Then
                    'if same URL find, no need to try it again
                    urlExternal = Nothing
                End If
            End If

        End Sub

    End Class

    <DataContract()>
    Public Class ClientConfigItemURL

        <DataMember()>
        Public Property Addr As String
        <DataMember()>
        Public Property Port As Nullable(Of Integer)
        <DataMember()>
        Public Property Secured As Boolean

        ''' <summary>
        ''' One instance is shared as the fallback address for every item; its properties are
        ''' settable, so a change to it affects every fallback.
        ''' </summary>
        Friend Shared Empty As New ClientConfigItemURL

        Public Function GetUrl(ByVal protocolType As NetworkProtocolTypeEnum) As String
            Dim url As String

            Select Case protocolType
                Case NetworkProtocolTypeEnum.HTTP
                    url = "http"
                Case NetworkProtocolTypeEnum.WS
                    url = "ws"
                Case Else
                    url = "http"
            End Select
            If Secured Then
                url &= "s"
            End If
            url &= "://"

            If String.IsNullOrEmpty(Addr) Then
                url &= "127.0.0.1:" '127.0.0.1:
            Else
                url &= Addr & ":" 'Addr:
            End If

            If Port Is Nothing OrElse Port = 0 Then
                url &= Constants.DefNetworkPort
            Else
                url &= Port.Value
            End If

            url &= "/"
            ' The check keeps the URL ending in "/" even if the suffix lacks one.
            If Not String.IsNullOrEmpty(Constants.DefNetworkAddressSuffix) Then
                url &= Constants.DefNetworkAddressSuffix
                If Not url.EndsWith("/") Then
                    url &= "/"
                End If
            End If

            Return url
        End Function

    End Class

    <DataMember()>
    Public Property Items As List(Of ClientConfigItem)
    <DataMember()>
    Public Property ExtDevices As List(Of Integer)
    <DataMember()>
    Public Property VirualKeyboard As Boolean
    <DataMember()>
    Public Property SelectedConfig As Guid
        Get
            Return m_SelectedConfig
        End Get
        Set(value As Guid)
            ' The event fires on every assignment, even an unchanged one, and passes the found
            ' item, which may be Nothing or a disabled item while the stored value becomes
            ' Guid.Empty.
            Dim item As ClientConfigItem = FindItem(value)

            If item Is Nothing OrElse Not item.Enabled Then
                value = Guid.Empty
            End If

            m_SelectedConfig = value
            RaiseEvent SelectedConfigChanged(Me, item)
        End Set
    End Property

    ''' <summary>
    ''' Guid.Empty never matches and skips the scan; otherwise the first item with the id wins.
    ''' Items must be set for any non-empty id.
    ''' </summary>
    Public Function FindItem(ByVal id As Guid) As ClientConfigItem

        If id = Guid.Empty Then
            Return Nothing
        End If

        For Each itm As ClientConfigItem In Me.Items
            If itm.Id = id Then
                Return itm
            End If
        Next

        Return Nothing
    End Function

    Public Function GetSelectedConfigItem() As ClientConfigItem
        Return FindItem(Me.m_SelectedConfig)
    End Function


End Class
