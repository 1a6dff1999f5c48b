function ShowError(kind, text) {
    document.getElementById('divErrorMessage').textContent = kind + ': ' + text;
}

function loadclick() {
    var message = document.getElementById('divErrorMessage').textContent,
        manager = Sys.WebForms.PageRequestManager.getInstance();
    manager.add_endRequest(function keepMessage() {
        var div = document.getElementById('divErrorMessage');
        if (div.textContent === message) return;
        manager.remove_endRequest(keepMessage);
        if (!div.textContent.trim()) div.textContent = message;
    });
    document.getElementById('btnLoad').click();
}

function numOnly(e) {
    return e.key.length !== 1 || (e.key >= '0' && e.key <= '9');
}

var lookupEntries = {};

function lookupCode(box, hidden) {
    var entries = lookupEntries[box.id] || {}, code;
    hidden.value = '';
    for (code in entries) {
        if (entries[code] === box.value) hidden.value = code;
    }
}

document.addEventListener('input', function (e) {
    var box = e.target, hidden, query, list;
    if (box.id === 'txtItem') {
        hidden = document.getElementById('hdnItemcode');
        query = 'list=item';
    } else if (/_txtOutletFoot(_-1)?$/.test(box.id)) {
        hidden = document.getElementById(box.id.replace('txtOutletFoot', 'hdnOutletFoot'));
        query = 'list=outlet&hocode=' + encodeURIComponent(document.getElementById('hdnHocode').value);
    } else {
        return;
    }
    list = document.getElementById(box.id + '_list');
    if (!list) {
        list = document.body.appendChild(document.createElement('datalist'));
        list.id = box.id + '_list';
    }
    box.setAttribute('list', list.id);
    lookupCode(box, hidden);
    var text = box.value, request = new XMLHttpRequest();
    request.open('GET', 'IssueLimitLookup.ashx?' + query + '&text=' + encodeURIComponent(text));
    request.onload = function () {
        if (request.status !== 200 || box.value !== text) return;
        var entries = JSON.parse(request.responseText), code, option;
        lookupEntries[box.id] = entries;
        list.innerHTML = '';
        for (code in entries) {
            option = list.appendChild(document.createElement('option'));
            option.value = entries[code];
        }
        lookupCode(box, hidden);
    };
    request.send();
});

document.addEventListener('click', function (e) {
    if (e.target.id === 'btClose') {
        e.preventDefault();
        window.close();
    }
});
