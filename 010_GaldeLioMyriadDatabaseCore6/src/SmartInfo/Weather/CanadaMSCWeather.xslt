<?xml version="1.0" encoding="utf-8"?>
<!-- Turns a citypage weather XML (siteData) into the one-line summary of current conditions that
     CanadaMscWeatherProvider shows as the headline and the first paragraph, e.g.
     "Toronto: Mostly Cloudy, -2.3°C, humidity 80%, wind NW 15 km/h". A site without current
     conditions gives the first forecast period's summary instead. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>

  <xsl:template match="/">
    <xsl:apply-templates select="siteData"/>
  </xsl:template>

  <xsl:template match="siteData">
    <xsl:variable name="current" select="currentConditions"/>
    <xsl:value-of select="normalize-space(location/name)"/>
    <xsl:text>: </xsl:text>
    <xsl:choose>
      <xsl:when test="normalize-space($current/condition) != '' or normalize-space($current/temperature) != ''">
        <xsl:value-of select="normalize-space($current/condition)"/>
        <xsl:if test="normalize-space($current/temperature) != ''">
          <xsl:if test="normalize-space($current/condition) != ''">
            <xsl:text>, </xsl:text>
          </xsl:if>
          <xsl:value-of select="normalize-space($current/temperature)"/>
          <xsl:text>°</xsl:text>
          <xsl:value-of select="$current/temperature/@units"/>
        </xsl:if>
        <xsl:if test="normalize-space($current/relativeHumidity) != ''">
          <xsl:text>, humidity </xsl:text>
          <xsl:value-of select="normalize-space($current/relativeHumidity)"/>
          <xsl:value-of select="$current/relativeHumidity/@units"/>
        </xsl:if>
        <xsl:if test="normalize-space($current/wind/speed) != ''">
          <xsl:text>, wind </xsl:text>
          <xsl:if test="normalize-space($current/wind/direction) != ''">
            <xsl:value-of select="normalize-space($current/wind/direction)"/>
            <xsl:text> </xsl:text>
          </xsl:if>
          <xsl:value-of select="normalize-space($current/wind/speed)"/>
          <xsl:text> </xsl:text>
          <xsl:value-of select="$current/wind/speed/@units"/>
        </xsl:if>
      </xsl:when>
      <xsl:otherwise>
        <xsl:value-of select="normalize-space(forecastGroup/forecast[1]/textSummary)"/>
      </xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
