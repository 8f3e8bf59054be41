<%@ WebService Language="C#" Class="firma" %>
