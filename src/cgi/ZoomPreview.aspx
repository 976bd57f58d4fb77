<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ZoomPreview" %>
