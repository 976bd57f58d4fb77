<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Holiday_Edit" %>
