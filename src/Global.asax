<%@ Application Language="VB" Inherits="WELNONO.Global_asax" %>
