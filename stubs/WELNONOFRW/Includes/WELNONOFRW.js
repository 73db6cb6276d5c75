/* STAND-IN: client script of the maker's framework (not available): toolbar, message box, grid,
   navigation and the page events the screens post (btnToolHidden, btnGHUHidden, btnHdnErrMsg, btnHidden). */
var blnAfterTBaction = false;

function FnEl(id) { return document.getElementById(id); }

/* Posts the form with the button as __EVENTTARGET, so the button's ServerClick runs. */
function FnPost(id) {
  var frm = document.forms[0], tgt = frm.elements['__EVENTTARGET'];
  if (!tgt) { tgt = document.createElement('input'); tgt.type = 'hidden'; tgt.name = '__EVENTTARGET'; frm.appendChild(tgt); }
  tgt.value = id;
  fnOnProcessStart();
  frm.submit();
}

function FnLinkUp(url) { window.top.location.href = url; }
function FnSessionEnded() { window.top.location.href = '/UI_login.aspx'; }
function fnOnProcessStart() { var s = FnEl('sbProcess'); if (s) s.innerHTML = 'Processing...'; }
function fnOnProcessEnd() { var s = FnEl('sbProcess'); if (s) s.innerHTML = ''; }

/* Toolbar: one button a letter of the access rights (HdnStrTag). */
var objTB = {
  names: { N: 'New', M: 'Modify', V: 'Open', F: 'Draft', C: 'Confirm', A: 'Approve', R: 'Reject', D: 'Delete',
           G: 'Get draft', U: 'Unauthorised', H: 'History', E: 'Execute', P: 'Print', L: 'Clear', Z: 'Cancel' },
  Build: function (scrType) {
    var bar = FnEl('divToolbar'), tag = FnEl('HdnStrTag'), i, c, html = '';
    if (!bar || !tag) return;
    for (i = 0; i < tag.value.length; i++) {
      c = tag.value.charAt(i);
      html += '<input type="button" class="tb" id="TB' + c + '" value="' + (objTB.names[c] || c) + '" onclick="FnToolClick(\'' + c + '\')" /> ';
    }
    bar.innerHTML = html;
  },
  fnChangeTBBtn: function (scrType) {
    var cur = FnEl('ToolTxt') ? FnEl('ToolTxt').value : '', b = FnEl('TB' + cur);
    if (b) b.className = 'tb tbon';
  }
};

function FnToolClick(c) {
  FnEl('PrevToolTxt').value = FnEl('ToolTxt').value;
  FnEl('ToolTxt').value = c;
  FnPost('GHU'.indexOf(c) >= 0 ? 'btnGHUHidden' : 'btnToolHidden');
}

function FnAfterTBaction(scrType) { blnAfterTBaction = true; }

/* Message box: shows MSGVALUE; OK, or Yes/No; the answer goes to btnHdnErrMsg in HdnErrMsgvalue.
   After a successful toolbar action OK posts Clear (L). */
function FnDispMsg(errXml, a, b, btnType, title, modal, defEvent, defFocus, yesNoText) {
  var doc = new DOMParser().parseFromString(errXml, 'text/xml'), node = doc.getElementsByTagName('MSGVALUE')[0];
  var text = node ? node.textContent : '', btns = FnEl('divMsgBtns');
  if (yesNoText) text += ' ' + yesNoText;
  FnEl('divMsgText').textContent = text;
  if (btnType == 'yesno') {
    btns.innerHTML = '<input type="button" id="btnMsgYes" value="Yes" onclick="FnMsgAnswer(\'Y\')" /> <input type="button" id="btnMsgNo" value="No" onclick="FnMsgAnswer(\'N\')" />';
  } else {
    btns.innerHTML = '<input type="button" id="btnMsgOk" value="OK" onclick="FnMsgAnswer(\'O\')" />';
  }
  FnEl('divMsgBox').style.display = 'block';
  var f = FnEl(defFocus == 'no' ? 'btnMsgNo' : (btnType == 'yesno' ? 'btnMsgYes' : 'btnMsgOk'));
  if (f) f.focus();
}

function FnMsgAnswer(val) {
  FnEl('divMsgBox').style.display = 'none';
  if (blnAfterTBaction && val == 'O') {
    FnEl('ToolTxt').value = 'L';
    FnPost('btnToolHidden');
    return;
  }
  FnEl('HdnErrMsgvalue').value = val;
  FnPost('btnHdnErrMsg');
}

/* Field event: a code was typed; the server fills its description. */
function FnFieldEvent() { FnPost('btnHidden'); }

/* Frequency chooser: kind and interval into HDNFreqDet as XML with attributes. */
function FnSetFreqDet() {
  var k = FnEl('selFreqKind').value, n = FnEl('txtFreqEvery').value;
  FnEl('HDNFreqDet').value = k ? '<FREQ KIND="' + k + '" INTERVAL="' + n + '" />' : '';
}
function FnShowFrequency(text) { var s = FnEl('spnFrequency'); if (s) s.textContent = text; }
function FnLoadFreq() {
  var h = FnEl('HDNFreqDet'), doc, kind, every;
  if (!h || !h.value) return;
  doc = new DOMParser().parseFromString(h.value, 'text/xml');
  kind = doc.getElementsByTagName('KIND')[0]; every = doc.getElementsByTagName('INTERVAL')[0];
  var el = doc.getElementsByTagName('FREQ')[0];
  FnEl('selFreqKind').value = kind ? kind.textContent : (el ? el.getAttribute('KIND') : '');
  FnEl('txtFreqEvery').value = every ? every.textContent : (el ? el.getAttribute('INTERVAL') : '1');
}

/* Grid: rows are <GRID><ROW><col>..</col></ROW></GRID> in the hidden field <grid>_XML. */
function FnGridCols(gridId) {
  return FnEl(gridId).getAttribute('data-cols').split(',').map(function (p) { var kv = p.split(':'); return { col: kv[0], ctl: kv[1] }; });
}
function FnGridDoc(gridId) {
  var x = FnEl(gridId + '_XML').value;
  return new DOMParser().parseFromString(x ? x : '<GRID></GRID>', 'text/xml');
}
function FnGridSave(gridId, doc) {
  FnEl(gridId + '_XML').value = doc.documentElement.childNodes.length ? new XMLSerializer().serializeToString(doc) : '';
  FnGridRender(gridId, doc);
}
function FnGridAdd(gridId) {
  var doc = FnGridDoc(gridId), cols = FnGridCols(gridId), row = doc.createElement('ROW'), i, el, v, seq = 0, rows = doc.getElementsByTagName('ROW');
  for (i = 0; i < rows.length; i++) { var s = rows[i].getElementsByTagName('SeqNo')[0]; if (s && +s.textContent > seq) seq = +s.textContent; }
  for (i = 0; i < cols.length; i++) {
    el = FnEl(cols[i].ctl);
    v = !el ? '' : (el.type == 'checkbox' ? (el.checked ? 'Y' : 'N') : el.value);
    if (cols[i].col == 'SeqNo' && !v) { v = String(seq + 1); if (el) el.value = v; }
    var c = doc.createElement(cols[i].col); c.textContent = v; row.appendChild(c);
  }
  doc.documentElement.appendChild(row);
  FnGridSave(gridId, doc);
}
function FnGridDelRow(gridId, idx) {
  var doc = FnGridDoc(gridId), row = doc.getElementsByTagName('ROW')[idx], del = FnEl(gridId + '_DEL'), s;
  if (!row) return;
  s = row.getElementsByTagName('SeqNo')[0];
  del.value = (del.value ? del.value + ',' : '') + (s ? s.textContent : idx + 1);
  row.parentNode.removeChild(row);
  FnGridSave(gridId, doc);
}
function FnGridRender(gridId, doc) {
  var cols = FnGridCols(gridId), rows = doc.getElementsByTagName('ROW'), html = '<tr>', i, j, n;
  for (j = 0; j < cols.length; j++) html += '<th>' + cols[j].col + '</th>';
  html += '<th></th></tr>';
  for (i = 0; i < rows.length; i++) {
    html += '<tr>';
    for (j = 0; j < cols.length; j++) { n = rows[i].getElementsByTagName(cols[j].col)[0]; html += '<td>' + (n ? n.textContent.replace(/</g, '&lt;') : '') + '</td>'; }
    html += '<td><a href="#" onclick="FnGridDelRow(\'' + gridId + '\',' + i + ');return false;">X</a></td></tr>';
  }
  FnEl(gridId + '_TBL').innerHTML = html;
}

window.addEventListener('load', function () {
  if (FnEl('divToolbar') && !FnEl('divToolbar').innerHTML) { objTB.Build(''); objTB.fnChangeTBBtn(''); }
  if (FnEl('selFreqKind')) FnLoadFreq();
});
