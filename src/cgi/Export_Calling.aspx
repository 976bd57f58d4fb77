<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Export_Calling" %>
