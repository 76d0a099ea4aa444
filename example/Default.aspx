<%@ Page Inherits="Example.DefaultPage" %>
<%@ Register TagPrefix="dr" Namespace="DrareRen" Assembly="DrareRen" %>
<html>
<body>
<form runat="server">
  <asp:DataGrid id="Products" runat="server" AutoGenerateColumns="False">
    <Columns>
      <dr:TextEditColumn HeaderText="Product" DataField="Product" />
      <dr:NumericColumn HeaderText="Price" DataField="Price" DecimalLength="2" MinValue="0.01" PositiveOnly="True" />
      <dr:CheckBoxColumn HeaderText="In stock" DataField="InStock" />
      <dr:DatePickerColumn HeaderText="Added" DataField="Added" Format="DDMMYYYY" DelimiterChar="." />
      <dr:DateTimeColumn HeaderText="Delivery" DataField="Delivery" Format="HHMM12" DelimiterChar=":" />
      <dr:UpDownColumn HeaderText="Category" DataField="Category" DisplayMember="Name" ValueMember="Id" Rows="1" />
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
