<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.BushoMaster_Export" %>
