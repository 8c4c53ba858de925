// Stand-in for window.showModalDialog, which Chromium no longer has. It shows the dialog page in a
// frame over the calling page, so that no pop-up is needed, and returns the caller's own value at once.
// When the dialog answers (FnModalDialogAnswer, called by the dialog page with its answer, or with
// none when it is closed), the frame goes and the answer goes into the field that the calling script
// fills, read from that script's "getElementById('<field>').value = <result>.str". The build copies
// it into src/Scripts.
(function () {
    if (window.showModalDialog) return;
    window.showModalDialog = function (url, args, features) {
        var script = document.currentScript;
        var match = script && /getElementById\('([^']+)'\)\.value\s*=\s*\w+\.str/.exec(script.text);
        var target = match ? match[1] : null;
        var cover = document.createElement('div');
        cover.style.cssText = 'position:fixed;top:0;left:0;right:0;bottom:0;background:rgba(0,0,0,0.3);z-index:1000';
        var frame = cover.appendChild(document.createElement('iframe'));
        frame.id = 'ModalDialog';
        frame.style.cssText = 'display:block;margin:80px auto;width:620px;height:320px;background:#fff;border:2px solid #666';
        window.FnModalDialogArgs = args;
        window.FnModalDialogAnswer = function (result) {
            if (target && result) document.getElementById(target).value = result.str;
            if (cover.parentNode) cover.parentNode.removeChild(cover);
        };
        frame.src = url;
        document.body.appendChild(cover);
        return { str: args ? args.str : '' };
    };
})();
