// Client script of the report screens: session end, links, messages and the toolbar.
function FnSessionEnded() { window.location.href = '/UI_Logout.aspx'; }

function FnLinkUp(url) { window.location.href = url; }

function fnOnProcessEnd() { var p = document.getElementById('sbProcess'); if (p) p.innerHTML = ''; }

// Shows the messages of an ERRMSG block; with post, the answer goes back through btnHdnErrMsg.
function FnShowMsgBox(xml, btnType, title, post) {
    var doc = new DOMParser().parseFromString(xml, 'text/xml'), box = document.getElementById('divMsg');
    var html = '<b>' + title + '</b><ul>', types = doc.documentElement.childNodes;
    for (var i = 0; i < types.length; i++) {
        if (types[i].nodeName.toUpperCase() == 'MSGBOXSET') continue;
        for (var j = 0; j < types[i].childNodes.length; j++) html += '<li>' + types[i].childNodes[j].textContent + '</li>';
    }
    html += '</ul>';
    var answers = btnType == 'yesno' ? [['Yes', 'Y'], ['No', 'N']] : [['OK', 'O']];
    for (var k = 0; k < answers.length; k++) html += '<input type="button" value="' + answers[k][0] + '" onclick="FnMsgAnswer(\'' + answers[k][1] + '\',' + post + ')" /> ';
    box.innerHTML = html;
    box.style.display = 'block';
}

function FnMsgAnswer(value, post) {
    document.getElementById('divMsg').style.display = 'none';
    if (!post) return;
    document.getElementById('HdnErrMsgvalue').value = value;
    document.getElementById('btnHdnErrMsg').click();
}

function FnDispMsg(xml, a, b, btnType, title, modal, defFocus, defEvent) { FnShowMsgBox(xml, btnType, title, true); }

function FnDispMsg1(xml, a, b, btnType, title, modal, defFocus, defEvent) { FnShowMsgBox(xml, btnType, title, false); }

// The toolbar in divKeyF: Clear (L), Execute (E), Print (P), as the access rights in HdnStrTag allow.
var objTB = {
    Buttons: [['L', 'Clear'], ['E', 'Execute'], ['P', 'Print']],
    Build: function (scrType) {
        var div = document.getElementById('divKeyF'), rights = document.getElementById('HdnStrTag').value, html = '';
        if (!div) return;
        for (var i = 0; i < this.Buttons.length; i++) {
            if (rights.indexOf(this.Buttons[i][0]) < 0) continue;
            html += '<input type="button" id="TB' + this.Buttons[i][0] + '" value="' + this.Buttons[i][1] + '" onclick="objTB.Click(\'' + this.Buttons[i][0] + '\')" /> ';
        }
        div.innerHTML = html;
    },
    fnChangeTBBtn: function (scrType) {
        var cur = document.getElementById('ToolTxt').value;
        for (var i = 0; i < this.Buttons.length; i++) {
            var btn = document.getElementById('TB' + this.Buttons[i][0]);
            if (btn) btn.className = this.Buttons[i][0] == cur ? 'current' : '';
        }
    },
    Click: function (action) {
        document.getElementById('ToolTxt').value = action;
        document.getElementById('btnToolHidden').click();
    }
};

window.addEventListener('DOMContentLoaded', function () {
    if (document.getElementById('divKeyF')) { objTB.Build(document.getElementById('HdnScrType').value || 'N'); objTB.fnChangeTBBtn('N'); }
});
