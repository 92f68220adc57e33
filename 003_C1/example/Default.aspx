<%@ Page Language="C#" %>
<%@ Register Assembly="C1.Web.Editor.3" Namespace="C1.Web.Editor" TagPrefix="c1" %>
<script runat="server">
	void Page_Load(object sender, EventArgs e)
	{
		SpellChecker.SetTextControlClientId("Text");
	}
</script>
<html>
<head runat="server"><title>Spell check</title></head>
<body>
<form id="form1" runat="server">
	<asp:ScriptManager ID="ScriptManager1" runat="server" />
	<textarea id="Text" cols="60" rows="4">This is a tset of the the spell checker.</textarea>
	<input type="button" value="Check spelling" onclick="check()" />
	<pre id="Result"></pre>
	<c1:SpellCheckerControl ID="SpellChecker" runat="server" />
</form>
<script type="text/javascript">
	function check() {
		var spell = $find('SpellChecker');
		spell.onCallbackComplete = function (result) { document.getElementById('Result').innerHTML = result; };
		spell.checkText(document.getElementById('Text').value);
	}
</script>
</body>
</html>
