<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.stringCipher_Decording" %>
