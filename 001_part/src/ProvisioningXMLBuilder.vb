Imports System.Xml.Serialization
Imports System.Collections.Generic

Public Class ProvisioningXMLBuilder
''' <summary>
''' XmlSerializer maps this class to a RootProvisioning document. It holds a provisioning element,
''' which contains a SIPAccounts list and an EncryptedProvisioningData text element.
''' </summary>
Public Class RootProvisioning

    Class Enums
        Public Enum SetValue
            Always = 1
            Never = 2
            IfExists = 3
            IfNotExists = 4
        End Enum
    End Class

    Class c_Provisioning
        ''' <summary>
        ''' XmlArray wraps the list in one SIPAccounts element with a SIPAccount child per item. A
        ''' Nothing list writes no wrapper at all.
        ''' </summary>
        <XmlArray("SIPAccounts")>
        <XmlArrayItem("SIPAccount")>
        Public Property SipAccounts As List(Of c_SipAccount)

        <XmlElement("EncryptedProvisioningData")>
        Public Property EncryptedProvisioningData As String

        Class c_SipAccount
            <XmlAttribute("table")>
            Public Property Table As String
            <XmlAttribute("prefix")>
            Public Property prefix As String
            <XmlAttribute("UniqueIDOfAccount")>
            Public Property UniqueIDOfAccount As String
            ''' <summary>
            ''' XmlElement on a list writes each Param as a repeated param element directly under
            ''' SIPAccount, with no wrapping element.
            ''' </summary>
            <XmlElement("param")>
            Public Property Params As List(Of Param)
        End Class
    End Class

    <XmlElement("provisioning")>
    Public Property Provisioning As c_Provisioning


End Class

Public Class Param
    <XmlAttribute("setvalue")>
    Public Property SetValue As String
    ''' <summary>
    ''' XmlSerializer's ShouldSerialize&lt;Name&gt; convention means the setvalue attribute is
    ''' written only when the string is non-empty.
    ''' </summary>
    Public Function ShouldSerializeSetValue() As Boolean
        Return Not String.IsNullOrEmpty(SetValue)
    End Function

    <XmlAttribute("name")>
    Public Property Name As String
    <XmlAttribute("value")>
    Public Property Value As String
    <XmlAttribute("encrypted")>
    Public Property Encrypted As Boolean
    ''' <summary>
    ''' With this convention the encrypted attribute appears only when True, so False is left out of
    ''' the output.
    ''' </summary>
    Public Function ShouldSerializeEncrypted() As Boolean
        Return Encrypted
    End Function
End Class


''' <summary>
''' Each section (license, autoconfig, polling) holds flat repeated param elements. Licensing splits
''' its params into a WebLicURLs group and a LicURLs group.
''' </summary>
Public Class EncryptedProvisioningData

    <XmlElement("license")>
    Public Property License As c_License

    <XmlElement("licensing")>
    Public Property Licensing As c_Licensing

    <XmlElement("autoconfig")>
    Public Property Autoconfig As c_Autoconfig

    <XmlElement("polling")>
    Public Property Polling As c_Polling

    Class c_License
        <XmlElement("param")>
        Public Property Params As List(Of Param)
    End Class

    Class c_Licensing


        <XmlElement("WebLicURLs")>
        Public Property WebLicURLs As c_WebLicURLs

        <XmlElement("LicURLs")>
        Public Property LicURLs As c_LicURLs
        Class c_WebLicURLs
            <XmlElement("param")>
            Public Property Params As List(Of Param)
        End Class
        Class c_LicURLs
            <XmlElement("param")>
            Public Property Params As List(Of Param)
        End Class
    End Class

    Class c_Autoconfig
        <XmlElement("param")>
        Public Property Params As List(Of Param)
    End Class

    Class c_Polling
        <XmlElement("param")>
        Public Property Params As List(Of Param)
    End Class

End Class
End Class
