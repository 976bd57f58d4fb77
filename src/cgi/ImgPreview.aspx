<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ImgPreview" %>
