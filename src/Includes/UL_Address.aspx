<%@ Page Language="C#" AutoEventWireup="false" Inherits="System.Web.UI.Page" %>
<!DOCTYPE html>
<html>
<head>
    <title>Address</title>
    <script type="text/javascript">
        // The address dialog: its argument is {str: address XML, strtag: 'Y' for read-only}; the answer is {str: address XML}.
        var Parts = ['Line1', 'Line2', 'City', 'PinCode'];
        var Args = window.dialogArguments || window.parent.FnModalDialogArgs || { str: '', strtag: '' };
        function FnLoad() {
            var doc = Args.str ? new DOMParser().parseFromString(Args.str, 'text/xml') : null;
            Parts.forEach(function (p) {
                var node = doc ? doc.getElementsByTagName(p)[0] : null;
                var box = document.getElementById(p);
                box.value = node ? node.textContent : '';
                box.readOnly = (Args.strtag == 'Y');
            });
            document.getElementById('btnSave').disabled = (Args.strtag == 'Y');
        }
        function FnSave() {
            var doc = document.implementation.createDocument('', 'ADDRESS', null);
            var addr = doc.documentElement.appendChild(doc.createElement('ADDR'));
            Parts.forEach(function (p) { addr.appendChild(doc.createElement(p)).textContent = document.getElementById(p).value; });
            var result = { str: new XMLSerializer().serializeToString(doc) };
            window.returnValue = result;
            FnClose(result);
        }
        // The answer (none on Close) goes to the showModalDialog stand-in when the page is in its frame.
        function FnClose(result) {
            if (window.parent.FnModalDialogAnswer) window.parent.FnModalDialogAnswer(result);
            window.close();
        }
    </script>
</head>
<body onload="FnLoad()">
    <table>
        <tr><td>Address line 1</td><td><input type="text" id="Line1" size="40" /></td></tr>
        <tr><td>Address line 2</td><td><input type="text" id="Line2" size="40" /></td></tr>
        <tr><td>City</td><td><input type="text" id="City" /></td></tr>
        <tr><td>Postal code</td><td><input type="text" id="PinCode" /></td></tr>
    </table>
    <input type="button" id="btnSave" value="Save" onclick="FnSave()" />
    <input type="button" id="btnCancel" value="Close" onclick="FnClose(null)" />
</body>
</html>
