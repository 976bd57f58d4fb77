<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.KyotenMaster_Search" %>
