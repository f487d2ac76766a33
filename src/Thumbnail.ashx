<%@ WebHandler Language="VB" Class="SmartThumbnail.ThumbnailHandler" %>
