<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml">
<!-- Stand-in for Silverlight's XAML build step: a page's InitializeComponent and x:Name fields. -->
<xsl:output method="text"/>
<xsl:param name="page"/>
<xsl:template match="/*">Imports System.Windows
Imports System.Windows.Controls
Partial Public Class <xsl:value-of select="@x:Class"/>
<xsl:for-each select="//*[@x:Name]">
Friend WithEvents <xsl:value-of select="@x:Name"/> As <xsl:if test="starts-with(namespace-uri(), 'clr-namespace:')">Global.<xsl:value-of select="substring-after(namespace-uri(), ':')"/>.</xsl:if><xsl:value-of select="local-name()"/></xsl:for-each>
Public Sub InitializeComponent()
Application.LoadComponent(Me, New Uri("/SL4_ImageTransitionShow;component/<xsl:value-of select="$page"/>", UriKind.Relative))<xsl:for-each select="//*[@x:Name]">
Me.<xsl:value-of select="@x:Name"/> = FindName("<xsl:value-of select="@x:Name"/>")</xsl:for-each>
End Sub
End Class
</xsl:template>
</xsl:stylesheet>
