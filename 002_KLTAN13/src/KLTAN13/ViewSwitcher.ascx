<%@ Control Language="C#" AutoEventWireup="false" Inherits="KLTAN13.ViewSwitcher" %>
