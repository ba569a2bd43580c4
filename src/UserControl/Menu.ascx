<%@ Control Language="C#" AutoEventWireup="false" Inherits="UserControl_Menu" %>
<div class="menu">Inventory</div>
