Imports System.Xml
Imports System.IO

''' <summary>
''' Wraps one XML document loaded from disk. Callers open it with a file path and a root element
''' name, read values by slash-separated paths under that root with a typed default, and write
''' values that stay in memory until Save_Config_File writes the whole document back. Every public
''' member checks m_bOpen first, so on an unopened instance reads return the default and writes
''' return False.
''' </summary>
Public Class ConfigFile

    ''' <summary>
    ''' Set only by Open and never cleared, so an instance can be opened once; a second Open call
    ''' keeps the first file and base.
    ''' </summary>
    Private m_bOpen As Boolean
    Private m_strFileName As String
    ''' <summary>
    ''' Stored with a leading slash, e.g. Base "Settings" becomes "/Settings", so it can prefix
    ''' every XPath query as an absolute path from the document root.
    ''' </summary>
    Private m_strConfigBase As String

    Public xmlConfig As New XmlDocument
    ''' <summary>
    ''' Set by Get_First_Node, Delete_Node and Delete_Children to the section they looked up; after
    ''' Get_First_Node returns True, callers walk this node's children.
    ''' </summary>
    Public nodeConfig As XmlNode
    ''' <summary>
    ''' Filled only by Get_First_Node_Primary, so a caller can keep a position in one section while
    ''' nodeConfig is reused for another.
    ''' </summary>
    Public nodeConfigPrimary As XmlNode

    Public Sub New()
        m_bOpen = False
    End Sub

    ''' <summary>
    ''' Opens immediately and drops Open's result, so callers check IsOpen.
    ''' </summary>
    Public Sub New(ByVal Path As String, ByVal Base As String)
        m_bOpen = False
        Open(Path, Base)
    End Sub

    ReadOnly Property IsOpen() As Boolean
        Get
            Return m_bOpen
        End Get
    End Property

    ReadOnly Property CurrentPath() As String
        Get
            If m_bOpen Then
                Return m_strFileName
            Else
                Return ""
            End If
        End Get
    End Property

    ReadOnly Property CurrentBase() As String
        Get
            If m_bOpen Then
                Return m_strConfigBase
            Else
                Return ""
            End If
        End Get
    End Property

#Region " Open "

    ''' <summary>
    ''' Any load failure, such as a missing file, malformed XML or an access error, replaces the
    ''' document with an empty root element named Base. The file is written only when it does not
    ''' exist yet, so an existing unreadable file stays on disk until a later Save_Config_File
    ''' overwrites it. Returns True after the first successful call, whether loading succeeded or
    ''' fell back; later calls change nothing.
    ''' </summary>
    Public Function Open(ByVal Path As String, ByVal Base As String) As Boolean

        If m_bOpen = False Then
            Try
                xmlConfig.Load(Path)
            Catch ex As Exception
                ' unreadable - start empty, and create it only when it doesn't exist
                xmlConfig.LoadXml("<" & Base & "></" & Base & ">")
                ' An exception from Save here is not caught, so it reaches the caller and m_bOpen
                ' stays False.
                If Not File.Exists(Path) Then xmlConfig.Save(Path)
            End Try

            m_bOpen = True
            m_strConfigBase = "/" & Base
            m_strFileName = Path
        End If

        Return m_bOpen

    End Function


#End Region

#Region " Save_Config_File "

    ''' <summary>
    ''' Edits made by the Write, Append and Delete methods exist only in memory until this writes
    ''' the whole document; it does nothing when not open.
    ''' </summary>
    Public Sub Save_Config_File()

        If m_bOpen Then

            xmlConfig.Save(m_strFileName)

        End If

    End Sub

#End Region

#Region " Read_Config_Value "

    ''' <summary>
    ''' The overload is chosen by DefaultValue's type. KeyValue may hold slashes for nested elements
    ''' and includes the section, e.g. base "/Settings" and key "Db/Server" query
    ''' "/Settings/Db/Server", which Write_Config_Value("Db", "Server", ...) creates. With several
    ''' matches the first in document order wins. An empty element yields "" rather than the
    ''' default.
    ''' </summary>
    Public Function Read_Config_Value(ByVal KeyValue As String, ByVal DefaultValue As String) As String

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                Return oNode.InnerText
            End If

        End If

        Return DefaultValue

    End Function

    Public Function Read_Config_Value(ByVal KeyValue As String, ByVal DefaultValue As Integer) As Integer

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                ' Val parses only a leading numeric prefix and gives 0 when there is none, so
                ' "42abc" reads as 42 and "abc" as 0, not the default; CInt then rounds to even,
                ' so "2.5" becomes 2.
                Return CInt(Val(oNode.InnerText))
            End If

        End If

        Return DefaultValue

    End Function

    Public Function Read_Config_Value(ByVal KeyValue As String, ByVal DefaultValue As Double) As Double

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                ' Val always treats the period as the decimal separator, matching the invariant
                ' "0.00" text written by the Double overload, so "3.14" reads back as 3.14 in any
                ' culture.
                Return Val(oNode.InnerText)
            End If

        End If

        Return DefaultValue

    End Function

    Public Function Read_Config_Value(ByVal KeyValue As String, ByVal DefaultValue As Boolean) As Boolean

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                ' Any nonzero number is True. The Boolean writer stores 1 or 0; text such as
                ' "True" has no numeric prefix and reads as False.
                Return Val(oNode.InnerText) <> 0
            End If

        End If

        Return DefaultValue

    End Function

    Public Function Read_Config_Value(ByVal KeyValue As String, ByVal DefaultValue As Color) As Color

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                ' Expects the signed integer from Color.ToArgb written by the Color overload.
                ' Unlike the numeric readers, non-numeric text makes CInt throw instead of
                ' yielding 0.
                Return Color.FromArgb(CInt(oNode.InnerText))
            End If

        End If

        Return DefaultValue

    End Function


    ''' <summary>
    ''' Decrypts the stored text with the default Cryptos key. Text that is not valid Base64 makes
    ''' Decrypt throw; other decryption failures return "".
    ''' </summary>
    Public Function Read_Coded_Value(ByVal KeyValue As String, ByVal DefaultValue As String) As String

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                Dim MyCrypt As New Cryptos
                Return MyCrypt.Decrypt(oNode.InnerText)
            End If

        End If

        Return DefaultValue

    End Function

    ''' <summary>
    ''' strKey must be the same key that was passed to Write_Coded_Value, or decryption yields "" or
    ''' different text.
    ''' </summary>
    Public Function Read_Coded_Value(ByVal KeyValue As String, ByVal DefaultValue As String, ByVal strKey As String) As String

        Dim oNode As XmlNode

        If m_bOpen Then

            oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & KeyValue)
            If oNode IsNot Nothing Then
                Dim MyCrypt As New Cryptos(strKey)
                Return MyCrypt.Decrypt(oNode.InnerText)
            End If

        End If

        Return DefaultValue

    End Function


#End Region

#Region " Write_Config_Value "

    ''' <summary>
    ''' Sets the text of base/Section/Key, where Key may hold slashes. When the element is missing,
    ''' Validate_Node_path builds it and the lookup runs again. Returns True only when an element
    ''' was found and set; any exception, such as an invalid name in the path, gives False.
    ''' </summary>
    Public Function Write_Config_Value(ByVal SectionValue As String, ByVal KeyValue As String, ByVal NewValue As String) As Boolean

        Dim oNode As XmlElement

        If m_bOpen Then

            Try
                ' The match is converted to XmlElement; a non-element match, such as an attribute
                ' path, makes the conversion throw and the Catch returns False.
                oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue & "/" & KeyValue)
                If Not oNode Is Nothing Then
                    oNode.InnerText = NewValue
                    Return True
                Else
                    Validate_Node_path(SectionValue, KeyValue)
                    ' try one more time
                    oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue & "/" & KeyValue)
                    If Not oNode Is Nothing Then
                        oNode.InnerText = NewValue
                        Return True
                    End If
                End If
            Catch ex As Exception
                ' always return a function value
                Return False
            End Try

        End If

        Return False

    End Function

    Public Function Write_Config_Value(ByRef SectionValue As String, ByVal KeyValue As String, ByVal NewValue As Integer) As Boolean
        Return Write_Config_Value(SectionValue, KeyValue, NewValue.ToString)

    End Function

    Public Function Write_Config_Value(ByRef SectionValue As String, ByVal KeyValue As String, ByVal NewValue As Double) As Boolean
        ' Always two decimals with a period, e.g. 3.14159 is stored as "3.14" and 2 as "2.00", so
        ' extra precision is lost on the round trip.
        Return Write_Config_Value(SectionValue, KeyValue, NewValue.ToString("0.00", Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function Write_Config_Value(ByRef SectionValue As String, ByVal KeyValue As String, ByVal NewValue As Boolean) As Boolean
        ' Stores 1 for True and 0 for False, which the Boolean reader maps back through Val(...)
        ' <> 0.
        Return Write_Config_Value(SectionValue, KeyValue, IIf(NewValue, 1, 0))
    End Function

    Public Function Write_Config_Value(ByRef SectionValue As String, ByVal KeyValue As String, ByVal NewValue As Color) As Boolean
        ' ToArgb packs alpha, red, green and blue into one signed Integer, so opaque colors are
        ' stored as negative numbers, e.g. opaque white is -1.
        Return Write_Config_Value(SectionValue, KeyValue, NewValue.ToArgb())
    End Function

    ''' <summary>
    ''' The value is encrypted before the open check; Encrypt returns "" on failure, and that empty
    ''' text is then stored as the value. Lookup and creation work as in Write_Config_Value.
    ''' </summary>
    Public Function Write_Coded_Value(ByVal SectionValue As String, ByVal KeyValue As String, ByVal NewValue As String) As Boolean

        Dim oNode As XmlElement
        Dim strValue As String
        Dim MyCrypt As New Cryptos
        strValue = MyCrypt.Encrypt(NewValue)

        If m_bOpen Then

            Try
                oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue & "/" & KeyValue)
                If Not oNode Is Nothing Then
                    oNode.InnerText = strValue
                    Return True
                Else
                    Validate_Node_path(SectionValue, KeyValue)
                    ' try one more time
                    oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue & "/" & KeyValue)
                    If Not oNode Is Nothing Then
                        oNode.InnerText = strValue
                        Return True
                    End If
                End If
            Catch ex As Exception
                ' always return a function value
                Return False
            End Try

        End If

        Return False

    End Function

    ''' <summary>
    ''' Uses strKey instead of the default key; reading back needs the matching Read_Coded_Value
    ''' overload with the same key.
    ''' </summary>
    Public Function Write_Coded_Value(ByVal SectionValue As String, ByVal KeyValue As String, ByVal NewValue As String, ByVal strKey As String) As Boolean

        Dim oNode As XmlElement
        Dim strValue As String
        Dim MyCrypt As New Cryptos(strKey)
        strValue = MyCrypt.Encrypt(NewValue)

        If m_bOpen Then

            Try
                oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue & "/" & KeyValue)
                If Not oNode Is Nothing Then
                    oNode.InnerText = strValue
                    Return True
                Else
                    Validate_Node_path(SectionValue, KeyValue)
                    ' try one more time
                    oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue & "/" & KeyValue)
                    If Not oNode Is Nothing Then
                        oNode.InnerText = strValue
                        Return True
                    End If
                End If
            Catch ex As Exception
                ' always return a function value
                Return False
            End Try

        End If

        Return False

    End Function
#End Region

#Region " Append_Config_Value "

    ''' <summary>
    ''' Unlike Write_Config_Value, this always appends a new final element, even when one with that
    ''' name exists. Repeated calls therefore build a list of same-named siblings, which
    ''' Get_First_Node can walk, while Read_Config_Value sees only the first.
    ''' </summary>
    Public Function Append_Config_Value(ByVal SectionValue As String, ByVal KeyValue As String, ByVal NewValue As String) As Boolean

        If m_bOpen Then

            Try
                Append_Node_path(SectionValue, KeyValue, NewValue)
                Return True
            Catch ex As Exception
                ' always return a function value
                Return False
            End Try

        End If

        Return False

    End Function

#End Region

#Region " Delete_Node "

    ''' <summary>
    ''' Returns True only when the section exists and has at least one child node, a text node
    ''' included. An existing empty section returns False but still leaves nodeConfig set.
    ''' </summary>
    Public Function Get_First_Node(ByVal SectionValue) As Boolean

        If m_bOpen Then

            nodeConfig = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)
            If Not IsNothing(nodeConfig) Then
                Return Not (IsNothing(nodeConfig.FirstChild))
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' RemoveAll clears the section's children and attributes but keeps the element itself, so
    ''' later writes and appends reuse it and nodeConfig points at the emptied element.
    ''' </summary>
    Public Sub Delete_Node(ByVal SectionValue)

        If m_bOpen Then

            nodeConfig = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)
            If Not IsNothing(nodeConfig) Then
                nodeConfig.RemoveAll()
            End If

        End If

    End Sub

    Public Sub Delete_Children(ByVal SectionValue)

        If m_bOpen Then

            nodeConfig = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)
            If Not IsNothing(nodeConfig) Then
                If nodeConfig.HasChildNodes = True Then
                    ' RemoveAll on a child only empties it and doesn't detach it, so iterating
                    ' ChildNodes is unaffected; the RemoveAll that follows then detaches them all.
                    For Each node As XmlNode In nodeConfig.ChildNodes
                        node.RemoveAll()
                    Next node
                End If
                nodeConfig.RemoveAll()
            End If

        End If

    End Sub

#End Region

#Region " Get_First_Node_Primary "

    ''' <summary>
    ''' Same test as Get_First_Node, but it fills nodeConfigPrimary so an outer loop over one
    ''' section keeps its node while Get_First_Node moves nodeConfig.
    ''' </summary>
    Public Function Get_First_Node_Primary(ByVal SectionValue) As Boolean

        If m_bOpen Then

            nodeConfigPrimary = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)
            If Not IsNothing(nodeConfigPrimary) Then
                Return Not (IsNothing(nodeConfigPrimary.FirstChild))
            End If

        End If

        Return False

    End Function

#End Region

#Region " Private Worker Functions "

    ''' <summary>
    ''' Builds the element chain for Section/Key. Every key segment except the last is created only
    ''' when missing, and the last is always appended as a new empty element. For example, base
    ''' "/Settings", section "Db" and key "Conn/Server" ensure /Settings/Db and /Settings/Db/Conn,
    ''' then append an empty Server under Conn.
    ''' </summary>
    Private Sub Validate_Node_path(ByVal SectionValue As String, ByVal KeyValue As String)

        Dim oNode As XmlNode
        Dim strSplitKey() As String

        Dim oNodeChild As XmlElement
        Dim i As Integer
        Dim strNodePath As String

        strSplitKey = KeyValue.Split("/"c)

        oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase)
        If oNode Is Nothing Then
            oNode = xmlConfig.CreateNode(XmlNodeType.Element, m_strConfigBase, xmlConfig.NamespaceURI)
            xmlConfig.AppendChild(oNode)
        End If

        oNodeChild = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)
        If oNodeChild Is Nothing Then
            oNodeChild = xmlConfig.CreateNode(XmlNodeType.Element, SectionValue, xmlConfig.NamespaceURI)
            oNode.AppendChild(oNodeChild)
        End If

        ' Queries again so oNode is the section element whether it was found or just created.
        oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)

        strNodePath = m_strConfigBase & "/" & SectionValue
        ' Stops before the last segment, leaving i at its index for the final element; with a
        ' one-segment key the loop body never runs and i stays 0.
        For i = 0 To strSplitKey.Length - 2
            strNodePath = strNodePath & "/" & strSplitKey(i)
            oNodeChild = xmlConfig.DocumentElement.SelectSingleNode(strNodePath)
            If oNodeChild Is Nothing Then
                oNodeChild = xmlConfig.CreateNode(XmlNodeType.Element, strSplitKey(i), xmlConfig.NamespaceURI)
                oNode.AppendChild(oNodeChild)
            End If
            ' Moves oNode down one level so the next segment is created under it.
            oNode = xmlConfig.DocumentElement.SelectSingleNode(strNodePath)
        Next

        oNodeChild = xmlConfig.CreateElement(strSplitKey(i))
        oNodeChild.InnerText = ""
        oNode.AppendChild(oNodeChild)

    End Sub

    ''' <summary>
    ''' Follows the same walk as Validate_Node_path, but the final element gets NewValue and is
    ''' appended without checking for an existing element of that name.
    ''' </summary>
    Private Sub Append_Node_path(ByVal SectionValue As String, ByVal KeyValue As String, ByVal NewValue As String)

        Dim oNode As XmlNode
        Dim strSplitKey() As String

        Dim oNodeChild As XmlElement
        Dim i As Integer
        Dim strNodePath As String

        strSplitKey = KeyValue.Split("/"c)

        oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase)
        If oNode Is Nothing Then
            oNode = xmlConfig.CreateNode(XmlNodeType.Element, m_strConfigBase, xmlConfig.NamespaceURI)
            xmlConfig.AppendChild(oNode)
        End If

        oNodeChild = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)
        If oNodeChild Is Nothing Then
            oNodeChild = xmlConfig.CreateNode(XmlNodeType.Element, SectionValue, xmlConfig.NamespaceURI)
            oNode.AppendChild(oNodeChild)
        End If

        oNode = xmlConfig.DocumentElement.SelectSingleNode(m_strConfigBase & "/" & SectionValue)

        strNodePath = m_strConfigBase & "/" & SectionValue
        For i = 0 To strSplitKey.Length - 2
            strNodePath = strNodePath & "/" & strSplitKey(i)
            oNodeChild = xmlConfig.DocumentElement.SelectSingleNode(strNodePath)
            If oNodeChild Is Nothing Then
                oNodeChild = xmlConfig.CreateNode(XmlNodeType.Element, strSplitKey(i), xmlConfig.NamespaceURI)
                oNode.AppendChild(oNodeChild)
            End If
            oNode = xmlConfig.DocumentElement.SelectSingleNode(strNodePath)
        Next

        oNodeChild = xmlConfig.CreateElement(strSplitKey(i))
        oNodeChild.InnerText = NewValue
        oNode.AppendChild(oNodeChild)

    End Sub


#End Region


    ' Report URL configured at Setup - we want to be able to read and verify 
    Function Get_ReportServer_Port() As String
        ' Returns the machine name with ":8080" added only when the report server configuration
        ' file under Program Files contains ":8080". If the file is not there and the folder path
        ' ends in " (x86)", the suffix is removed and the path is checked again; if the file is
        ' still not found, the plain machine name is returned.
        Dim strConfigFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        If File.Exists(strConfigFile + "\Microsoft SQL Server\MSRS10_50.GARBEVAN\Reporting Services\ReportServer\rsreportserver.config") = False Then
            If strConfigFile.EndsWith(" (x86)") Then
                ' Removes the six characters of " (x86)", e.g. "C:\Program Files (x86)" becomes
                ' "C:\Program Files".
                strConfigFile = Mid(strConfigFile, 1, Len(strConfigFile) - 6)
            End If
            If File.Exists(strConfigFile + "\Microsoft SQL Server\MSRS10_50.GARBEVAN\Reporting Services\ReportServer\rsreportserver.config") = False Then
                Return Environment.MachineName
            End If
        End If
        strConfigFile = strConfigFile + "\Microsoft SQL Server\MSRS10_50.GARBEVAN\Reporting Services\ReportServer"
        ' A plain substring test, so ":8080" anywhere in the file, commented text included, counts
        ' as a match.
        If ScanFile(strConfigFile + "\rsreportserver.config", ":8080") = True Then
            Return Environment.MachineName + ":8080"
        End If
        Return Environment.MachineName

    End Function

    ' True when any line of the file contains keyword
    Private Function ScanFile(ByVal filename As String, ByRef keyword As String) As Boolean
        ' Reading stops at the first matching line; keyword is never changed despite being ByRef.
        Dim blnFound As Boolean = False
        Using sr As StreamReader = New StreamReader(filename)
            Dim str As String = sr.ReadLine()
            While str IsNot Nothing
                If str.Contains(keyword) Then
                    blnFound = True
                    Exit While
                End If
                str = sr.ReadLine()
            End While
        End Using

        Return blnFound

    End Function


End Class
