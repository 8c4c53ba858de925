// The client functions that the screens' server code writes into the pages.
function FnVal(id) { var el = document.getElementById(id); return el ? el.value : ''; }
function FnSetVal(id, value) { var el = document.getElementById(id); if (el) el.value = value; }
function FnPost(id) { var el = document.getElementById(id); if (el) { fnOnProcessStart(); el.click(); } }

// The toolbar: a button for each letter that the rights in HdnStrTag allow. A click puts the
// letter in ToolTxt and posts btnToolHidden, or btnGHUHidden for G, H and U.
var objTB = {
    Letters: 'NMDVZLFGCARUHPE',
    Names: { N: 'New', M: 'Modify', D: 'Delete', V: 'View', Z: 'Cancel', L: 'Clear', F: 'Draft', G: 'Get draft', C: 'Confirm',
             A: 'Authorise', R: 'Reject', U: 'Unauthorised', H: 'History', P: 'Print', E: 'Execute' },
    Build: function (scrType) {
        var div = document.getElementById('divToolBar');
        if (!div) return;
        var rights = FnVal('HdnStrTag');
        div.innerHTML = '';
        for (var i = 0; i < objTB.Letters.length; i++) {
            var letter = objTB.Letters.charAt(i);
            if (rights.indexOf(letter) < 0) continue;
            var btn = document.createElement('input');
            btn.type = 'button';
            btn.id = 'TB_' + letter;
            btn.value = letter + ' ' + objTB.Names[letter];
            btn.onclick = (function (l) { return function () { objTB.Click(l); }; })(letter);
            div.appendChild(btn);
        }
        div.setAttribute('data-built', scrType || '');
    },
    fnChangeTBBtn: function (scrType) {
        var current = FnVal('ToolTxt');
        for (var i = 0; i < objTB.Letters.length; i++) {
            var btn = document.getElementById('TB_' + objTB.Letters.charAt(i));
            if (btn) btn.style.fontWeight = (objTB.Letters.charAt(i) == current) ? 'bold' : 'normal';
        }
    },
    Click: function (letter) {
        FnSetVal('ToolTxt', letter);
        FnPost('GHU'.indexOf(letter) >= 0 ? 'btnGHUHidden' : 'btnToolHidden');
    }
};

// Shows MSGVALUE of the ERRMSG; a yes/no message sets HdnErrMsgvalue to Y or N. Then btnHdnErrMsg
// is posted, except after a successful toolbar action (HdnErrMsgTxt -1), where FnAfterTBaction follows.
function FnDispMsg(errXml, a, b, btnType, title, modal, defFocus, defEvent, expMsg) {
    var doc = new DOMParser().parseFromString(errXml, 'text/xml');
    var node = doc.getElementsByTagName('MSGVALUE')[0];
    var msg = node ? node.textContent : '';
    if (expMsg) msg += '\n' + expMsg;
    if (btnType == 'yesno') {
        FnSetVal('HdnErrMsgvalue', confirm(msg) ? 'Y' : 'N');
    } else {
        if (msg) alert(msg);
        FnSetVal('HdnErrMsgvalue', '');
    }
    if (FnVal('HdnErrMsgTxt') == '-1') { FnSetVal('HdnErrMsgTxt', ''); return; }
    FnPost('btnHdnErrMsg');
}

// After a successful toolbar action the entry is cancelled (Z): cleared, keys open for the next one.
function FnAfterTBaction(scrType) {
    FnSetVal('ToolTxt', 'Z');
    FnPost('btnToolHidden');
}

function FnLinkUp(url) { window.top.location.href = url; }
function FnSessionEnded() { alert('Your session has ended. Please sign in again.'); FnLinkUp('/UI_login.aspx'); }
function fnOnProcessStart() { if (document.body) document.body.style.cursor = 'wait'; }
function fnOnProcessEnd() { if (document.body) document.body.style.cursor = 'default'; }
// These screens have no client tasks of their own.
function FnExecuteTasks(taskName) { }

// Sets a control's properties from the business object's task rows ('true' or 'false' each).
function FnTaskGroupsProp(ctl, enable, visible, readonly, rowhide, clear) {
    var el = document.getElementById(ctl) || document.getElementById(ctl + '_TEXT');
    if (!el) return;
    if (enable) el.disabled = (enable == 'false');
    if (visible) el.style.display = (visible == 'false') ? 'none' : '';
    if (readonly) el.readOnly = (readonly == 'true');
    if (rowhide) { var row = el.closest('tr'); if (row) row.style.display = (rowhide == 'true') ? 'none' : ''; }
    if (clear == 'true') el.value = '';
}

// The grids: rows kept as XML in <grid>_XML; deleted keys in <grid>_DEL, separated by |.
var WGrid = {
    Columns: function (id) {
        var fields = document.getElementById(id).getAttribute('data-fields').split(',');
        return fields.map(function (f) { return { ctl: f, col: f.replace(/^(DTXT|TXT|CBO|HDN|CHK|TTN|TTD|LBL|MUL)/, '') }; });
    },
    Rows: function (id) {
        var xml = FnVal(id + '_XML'), rows = [];
        if (!xml) return rows;
        var nodes = new DOMParser().parseFromString(xml, 'text/xml').getElementsByTagName('ROW');
        for (var i = 0; i < nodes.length; i++) {
            var row = {};
            for (var c = nodes[i].firstChild; c; c = c.nextSibling) if (c.nodeType == 1) row[c.nodeName] = c.textContent;
            rows.push(row);
        }
        return rows;
    },
    Save: function (id, rows) {
        var doc = document.implementation.createDocument('', 'ROWS', null);
        rows.forEach(function (row) {
            var el = doc.createElement('ROW');
            for (var k in row) { var c = doc.createElement(k); c.textContent = row[k]; el.appendChild(c); }
            doc.documentElement.appendChild(el);
        });
        FnSetVal(id + '_XML', rows.length ? new XMLSerializer().serializeToString(doc) : '');
        WGrid.Render(id);
    },
    AddRow: function (id) {
        var row = {};
        WGrid.Columns(id).forEach(function (c) {
            var el = document.getElementById(c.ctl) || document.getElementById(c.ctl + '_TEXT');
            row[c.col] = !el ? '' : (el.type == 'checkbox' ? (el.checked ? 'Y' : 'N') : el.value);
        });
        var rows = WGrid.Rows(id);
        rows.push(row);
        WGrid.Save(id, rows);
    },
    DelRow: function (id, index) {
        var rows = WGrid.Rows(id), cols = WGrid.Columns(id);
        var key = rows[index][cols[0].col] || '';
        FnSetVal(id + '_DEL', FnVal(id + '_DEL') + key + '|');
        rows.splice(index, 1);
        WGrid.Save(id, rows);
    },
    Render: function (id) {
        var tbl = document.getElementById(id + '_TBL');
        if (!tbl) return;
        var cols = WGrid.Columns(id), rows = WGrid.Rows(id);
        var enabled = document.getElementById(id).getAttribute('data-enabled') == 'true';
        tbl.innerHTML = '';
        var head = tbl.insertRow(-1);
        cols.forEach(function (c) { head.insertCell(-1).textContent = c.col; });
        rows.forEach(function (row, i) {
            var tr = tbl.insertRow(-1);
            cols.forEach(function (c) { tr.insertCell(-1).textContent = row[c.col] || ''; });
            if (enabled) {
                var btn = document.createElement('input');
                btn.type = 'button'; btn.value = 'Delete';
                btn.onclick = function () { WGrid.DelRow(id, i); };
                tr.insertCell(-1).appendChild(btn);
            }
        });
    }
};

document.addEventListener('DOMContentLoaded', function () {
    var div = document.getElementById('divToolBar');
    if (div && !div.hasAttribute('data-built')) { objTB.Build(FnVal('HdnScrType')); objTB.fnChangeTBBtn(FnVal('HdnScrType')); }
});
