Option Explicit On
Option Infer Off

Imports System.Web.HttpUtility
Imports Microsoft.VisualBasic
Imports System.ComponentModel

Namespace Utility
''' <summary>
''' The brackets let the class use the keyword as its name. Inside it, "As String" still means
''' System.String.
''' </summary>
Public Class [String]

    ''' <summary>
    ''' Nothing until SetupHtmlEntities runs. UrlEncode and UrlDecode loop over it for any string
    ''' longer than three characters, so setup must come first.
    ''' </summary>
    Public Shared HtmlEntities As List(Of Entity)

    ''' <summary>
    ''' Sets up an enumerated list of all known HTML entities and their ASCII equivalents.
    ''' </summary>
    Friend Shared Sub SetupHtmlEntities()

        ' 32 is only the starting capacity; the list grows to hold every entry below.
        HtmlEntities = New List(Of Entity)(32)
        ' UrlEncode and UrlDecode apply entries in list order, each replacement working on the
        ' output of the earlier ones, so reordering can change results. Several entries decode to
        ' the same character, so decoding is many-to-one; UrlEncode uses the first entry for each
        ' character, and UrlDecode decodes the ampersands last.
        HtmlEntities.Add(New Entity("&amp;", "&"))
        HtmlEntities.Add(New Entity("&lt;", "<"))
        HtmlEntities.Add(New Entity("&gt;", ">"))
        HtmlEntities.Add(New Entity("&quot;", """"))
        HtmlEntities.Add(New Entity("&apos;", "'"))
        HtmlEntities.Add(New Entity("&lsquo;", "‘"))
        HtmlEntities.Add(New Entity("&rsquo;", "’"))
        HtmlEntities.Add(New Entity("&ldquo;", """"))
        HtmlEntities.Add(New Entity("&rdquo;", """"))
        HtmlEntities.Add(New Entity("&copy;", "©"))
        HtmlEntities.Add(New Entity("&reg;", "®"))
        HtmlEntities.Add(New Entity("&trade;", "™"))
        HtmlEntities.Add(New Entity("&cent;", "¢"))
        HtmlEntities.Add(New Entity("&pound;", "£"))
        HtmlEntities.Add(New Entity("&euro;", "€"))
        HtmlEntities.Add(New Entity("&times;", "×"))
        HtmlEntities.Add(New Entity("&deg;", "°"))
        HtmlEntities.Add(New Entity("&sect;", "§"))
        HtmlEntities.Add(New Entity("&uml;", "¨"))
        HtmlEntities.Add(New Entity("&ordf;", "ª"))
        HtmlEntities.Add(New Entity("&laquo;", "«"))
        HtmlEntities.Add(New Entity("&raquo;", "»"))
        HtmlEntities.Add(New Entity("&not;", "¬"))
        HtmlEntities.Add(New Entity("&macr;", "¯"))
        HtmlEntities.Add(New Entity("&plusmn;", "±"))
        HtmlEntities.Add(New Entity("&sup1;", "¹"))
        HtmlEntities.Add(New Entity("&sup2;", "²"))
        HtmlEntities.Add(New Entity("&sup3;", "³"))
        HtmlEntities.Add(New Entity("&acute;", "´"))
        HtmlEntities.Add(New Entity("&micro;", "µ"))
        HtmlEntities.Add(New Entity("&para;", "¶"))
        HtmlEntities.Add(New Entity("&middot;", "·"))
        HtmlEntities.Add(New Entity("&cedil;", "¸"))
        HtmlEntities.Add(New Entity("&ordm;", "º"))
        HtmlEntities.Add(New Entity("&frac14;", "¼"))
        HtmlEntities.Add(New Entity("&frac12;", "½"))
        HtmlEntities.Add(New Entity("&frac34;", "¾"))
        HtmlEntities.Add(New Entity("&iquest;", "¿"))
        HtmlEntities.Add(New Entity("&iexcl;", "¡"))
        ' Numeric references match only as these exact strings; any other number, or a hex form,
        ' is left unchanged.
        HtmlEntities.Add(New Entity("&#8212;", "—"))
        HtmlEntities.Add(New Entity("&#8211;", "–"))
        HtmlEntities.Add(New Entity("&#8216;", "‘"))
        HtmlEntities.Add(New Entity("&#8217;", "'"))
        HtmlEntities.Add(New Entity("&#8220;", """"))
        HtmlEntities.Add(New Entity("&#8221;", """"))
        HtmlEntities.Add(New Entity("&#8230;", "…"))
        ' Zero-padded and unpadded forms are different strings, so each spelling needs its own
        ' entry.
        HtmlEntities.Add(New Entity("&#038;", "&"))
        HtmlEntities.Add(New Entity("&#38;", "&"))
        HtmlEntities.Add(New Entity("&#39;", "'"))
        HtmlEntities.Add(New Entity("&#039;", "'"))

    End Sub

    ''' <summary>
    ''' Encodes a given URL so that all ASCII text is replaced with HTML entities.
    ''' </summary>
    Public Shared Function UrlEncode(ByVal url As String) As String

        Dim encoded As String = url

        If url Is Nothing Then Return Nothing
        ' Values of three characters or fewer come back unchanged, so "a<b" is not encoded.
        If url.Length <= 3 Then Return url

        Dim entity As Entity
        Dim encodedCharacters As New List(Of String)
        For Each entity In HtmlEntities
            If Not encodedCharacters.Contains(entity.Decoded) Then encoded = encoded.Replace(entity.Decoded, entity.Encoded)
            encodedCharacters.Add(entity.Decoded)
        Next

        Return encoded

    End Function

    ''' <summary>
    ''' Decodes a given URL so that all HTML entities are replaced with ASCII text.
    ''' </summary>
    Public Shared Function UrlDecode(ByVal url As String) As String

        Dim decoded As String = url

        If url Is Nothing Then Return Nothing
        ' The shortest entity here, "&lt;", is four characters, so a shorter string cannot hold
        ' one.
        If url.Length <= 3 Then Return url

        Dim entity As Entity
        For Each entity In HtmlEntities
            ' Replace is ordinal and case-sensitive, so "&AMP;" is not decoded.
            If entity.Decoded <> "&" Then decoded = decoded.Replace(entity.Encoded, entity.Decoded)
        Next
        ' Ampersands last, so that an escaped entity such as "&amp;lt;" stays "&lt;".
        For Each entity In HtmlEntities
            If entity.Decoded = "&" Then decoded = decoded.Replace(entity.Encoded, entity.Decoded)
        Next

        Return decoded

    End Function

    ''' <summary>
    ''' One encoded/decoded pair. Neither value may be empty or Nothing once the pair is in
    ''' HtmlEntities, because String.Replace throws on an empty or null search string.
    ''' </summary>
    Public Class Entity

        Private _encoded As String = ""
        <Category(""), DefaultValue(""), Browsable(True), Description("")>
        Public Property Encoded As String
            Get
                Return Me._encoded
            End Get
            Set(ByVal value As String)
                Me._encoded = value
            End Set
        End Property


        Private _decoded As String = ""
        <Category(""), DefaultValue(""), Browsable(True), Description("")>
        Public Property Decoded As String
            Get
                Return Me._decoded
            End Get
            Set(ByVal value As String)
                Me._decoded = value
            End Set
        End Property

        Public Sub New(ByVal encoded As String, ByVal decoded As String)
            _encoded = encoded
            _decoded = decoded
        End Sub

    End Class

End Class
End Namespace
