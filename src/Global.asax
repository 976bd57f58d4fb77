<%@ Application Language="C#" Inherits="BizCardWEB.Global_asax" %>
