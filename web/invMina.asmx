<%@ WebService Language="C#" Class="invMina" %>
