// Stand-in for window.showModalDialog, which Chromium no longer has. It opens the dialog page in a
// window and returns the caller's own value at once; when the dialog answers (FnModalDialogAnswer,
// called by the dialog page), the answer goes into the field that the calling script fills, read from
// that script's "getElementById('<field>').value = <result>.str". The build copies it into src/Scripts.
(function () {
    if (window.showModalDialog) return;
    window.showModalDialog = function (url, args, features) {
        var script = document.currentScript;
        var match = script && /getElementById\('([^']+)'\)\.value\s*=\s*\w+\.str/.exec(script.text);
        var target = match ? match[1] : null;
        window.FnModalDialogArgs = args;
        window.FnModalDialogAnswer = function (result) {
            if (target && result) document.getElementById(target).value = result.str;
        };
        window.open(url, 'ModalDialog', 'width=620,height=320');
        return { str: args ? args.str : '' };
    };
})();
