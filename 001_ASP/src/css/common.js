// 共通スクリプト（全ページ）
// ページ読込時：入力パネルのキー作成、リストのスクロール復元、↑↓ボタン設定、メッセージ表示

var gstrListId = 'sprList';
var gstrDatePart = 'txtInputDateY';

function fncGet(strId) {
    return document.getElementById(strId);
}

// 読込時処理の追加
function fncAddLoad(fncLoad) {
    if (window.addEventListener) {
        window.addEventListener('load', fncLoad, false);
    } else {
        window.attachEvent('onload', fncLoad);
    }
}

// 前後の空白を除いた値（要素が無ければ空）
function fncValue(strId) {
    var objItem = fncGet(strId);
    return objItem ? objItem.value.replace(/^[\s　]+|[\s　]+$/g, '') : '';
}

// 入力チェック：blnNeed で必須、空でなければ数字のみ（全角数字可）
function fncCheckNumber(strId, strName, blnNeed) {
    var objItem = fncGet(strId);
    if (!objItem) return true;
    var strValue = fncValue(strId);
    if (strValue.length == 0 && !blnNeed) return true;
    if (/^[0-9０-９]+$/.test(strValue)) return true;
    alert(strName + 'の入力を確認してください。');
    try { objItem.focus(); } catch (e) { }
    return false;
}

// 入力チェック：必須
function fncCheckNeed(strId, strName) {
    var objItem = fncGet(strId);
    if (!objItem || fncValue(strId).length > 0) return true;
    alert(strName + 'を入力してください。');
    try { objItem.focus(); } catch (e) { }
    return false;
}

// 検索（inspection, personal, layout）：空でない番号欄は数字
function fncCheckInput() {
    return fncCheckNumber('txtTownCode', '町丁目', false) && fncCheckNumber('txtWardCode', '投票区', false) &&
        fncCheckNumber('txtBookNum', '簿冊', false) && fncCheckNumber('txtPageNum', '頁', false) &&
        fncCheckNumber('txtLineNum', '行', false);
}

function fncAskEnd() {
    return confirm('終了します。よろしいですか？');
}

// 処理中表示（intHide ミリ秒後に消す：0 は消さない）
function fncWait(strText, intHide) {
    var objWait = fncGet('divWait');
    if (!objWait) {
        objWait = document.createElement('div');
        objWait.id = 'divWait';
        objWait.className = 'cssWait';
        document.body.appendChild(objWait);
    }
    objWait.innerHTML = '<span>' + strText + '</span>';
    objWait.style.display = strText.length > 0 ? 'block' : 'none';
    document.body.style.cursor = 'wait';
    if (intHide > 0) {
        setTimeout(function () { objWait.style.display = 'none'; document.body.style.cursor = ''; }, intHide);
    }
    return true;
}

function fncShowWait() {
    return fncWait('処理中です。しばらくお待ちください。', 0);
}

// 短い処理：カーソルのみ
function fncShowWaitFew() {
    return fncWait('', 0);
}

// ファイル出力：ページは替わらないので少し後に消す
function fncShowWaitOutPut() {
    return fncWait('ファイルを作成しています。', 5000);
}

// リストをスクロールさせている要素（リスト自身か、overflow が auto/scroll の親）
function fncListScroller(objList) {
    var objItem = objList;
    while (objItem && objItem.nodeType == 1) {
        var objStyle = window.getComputedStyle ? window.getComputedStyle(objItem, null) : objItem.currentStyle;
        if (/auto|scroll/.test(objStyle.overflow + objStyle.overflowX + objStyle.overflowY)) return objItem;
        objItem = objItem.parentNode;
    }
    return null;
}

// スクロール位置の送信 "p;<リストID>;<行px>;<列px>;"
function fncListScrollSave() {
    var objList = fncGet(gstrListId);
    var objHid = fncGet('hidResetScroll');
    var objBox = objList ? fncListScroller(objList) : null;
    if (objHid && objBox) {
        objHid.value = 'p;' + gstrListId + ';' + objBox.scrollTop + ';' + objBox.scrollLeft + ';';
    }
    return true;
}

function fncShowWaitAndListScrollSave() {
    fncListScrollSave();
    return fncShowWait();
}

function fncShowWaitFewAndListScrollSave() {
    fncListScrollSave();
    return fncShowWaitFew();
}

// リストのデータ行（グリッドの tr data-row、表示順）
function fncListRows(objList) {
    var arrRows = [];
    var objTrs = objList.getElementsByTagName('tr');
    for (var i = 0; i < objTrs.length; i++) {
        if (objTrs[i].getAttribute('data-row') !== null) arrRows.push(objTrs[i]);
    }
    return arrRows;
}

// サーバーの応答 "c;<リストID>;<行>;<列>;" の位置へスクロール（値は残し、休止から戻る時も使う）
function fncListScrollLoad() {
    var objHid = fncGet('hidResetScroll');
    if (!objHid) return;
    var strDatas = objHid.value.split(';');
    var objList = strDatas.length == 5 && strDatas[0] == 'c' ? fncGet(strDatas[1]) : null;
    var objBox = objList ? fncListScroller(objList) : null;
    var arrRows = objBox ? fncListRows(objList) : [];
    var intRow = parseInt(strDatas[2], 10);
    var intCol = parseInt(strDatas[3], 10);
    if (arrRows.length == 0 || isNaN(intRow) || isNaN(intCol)) return;
    var objRow = arrRows[Math.min(intRow, arrRows.length - 1)];
    objBox.scrollTop = objRow.getBoundingClientRect().top - arrRows[0].getBoundingClientRect().top;
    var objCells = arrRows[0].getElementsByTagName('td');
    for (var i = 0; i < objCells.length; i++) {
        if (parseInt(objCells[i].getAttribute('data-col'), 10) >= intCol) {
            objBox.scrollLeft = objCells[i].getBoundingClientRect().left - objCells[0].getBoundingClientRect().left;
            break;
        }
    }
}

// ↑↓：グリッドの選択（hidden "<id>_sel" の "行,列,行数,列数"）を intBlock 行（1件分）上下に動かす
function fncRowMove(strListId, intStep, intBlock) {
    var objList = fncGet(strListId);
    var objSel = fncGet(strListId + '_sel');
    if (!objList || !objSel || !window.fpsSelect) return false;
    var arrRows = fncListRows(objList);
    var intBlocks = Math.floor(arrRows.length / intBlock);
    if (intBlocks == 0) return false;
    var blnRowMode = objList.getAttribute('data-mode') == 'row';
    var strSel = objSel.value.split(';')[0].split(',');
    var intCol = strSel.length == 4 ? parseInt(strSel[1], 10) : (blnRowMode ? -1 : 0);
    var intColCount = strSel.length == 4 ? parseInt(strSel[3], 10) : (blnRowMode ? -1 : 1);
    var intNow = intStep > 0 ? -1 : intBlocks;
    for (var i = 0; i < arrRows.length; i++) {
        if (strSel.length == 4 && arrRows[i].getAttribute('data-row') == strSel[0]) {
            intNow = Math.floor(i / intBlock);
            break;
        }
    }
    var intFirst = Math.max(0, Math.min(intNow + intStep, intBlocks - 1)) * intBlock;
    window.fpsSelect(strListId, parseInt(arrRows[intFirst].getAttribute('data-row'), 10), intCol, intBlock, intColCount);
    fncShowRows(objList, arrRows[intFirst], arrRows[intFirst + intBlock - 1]);
    return false;
}

// 選択した行を見える所へ（リストの枠の中、見出しの下。枠が伸びるときはページ）
function fncShowRows(objList, objFirst, objLast) {
    var objBox = fncListScroller(objList) || objList;
    var objHead = objList.getElementsByTagName('thead');
    var intTop = objBox.getBoundingClientRect().top + (objHead.length > 0 ? objHead[0].offsetHeight : 0);
    var intUp = objFirst.getBoundingClientRect().top - intTop;
    var intDown = objLast.getBoundingClientRect().bottom - (objBox.getBoundingClientRect().top + objBox.clientHeight);
    if (intUp < 0) {
        objBox.scrollTop += intUp;
    } else if (intDown > 0) {
        objBox.scrollTop += intDown;
    }
    if (objFirst.getBoundingClientRect().top < 0) objFirst.scrollIntoView(true);
    if (objLast.getBoundingClientRect().bottom > window.innerHeight) objLast.scrollIntoView(false);
}

// ↑↓ボタンの設定（送信しない）
function fncSetRowMove(strUpId, strDownId, strListId, intBlock) {
    var objUp = fncGet(strUpId);
    var objDown = fncGet(strDownId);
    if (objUp) objUp.onclick = function () { return fncRowMove(strListId, -1, intBlock); };
    if (objDown) objDown.onclick = function () { return fncRowMove(strListId, 1, intBlock); };
}

// ---- 入力パネルのキー ----
function fncKeyHtml(strValue, strClick) {
    return '<input type="button" value="' + strValue + '" onclick="' + strClick + '" />';
}

// キーの HTML（strKind: num, date, code）。sampling のページ文字列リソースにも同じものを置く
function fncKeysHtml(strKind) {
    var strHtml = '';
    var strRows;
    var i, j;
    if (strKind == 'date') {
        strRows = ['明治', '大正', '昭和', '平成', '令和'];
        for (i = 0; i < strRows.length; i++) strHtml += fncKeyHtml(strRows[i], 'fncKeyEra(this)');
        strHtml += '<br />';
        strRows = ['789', '456', '123', '0'];
        for (i = 0; i < strRows.length; i++) {
            for (j = 0; j < strRows[i].length; j++) strHtml += fncKeyHtml(strRows[i].charAt(j), 'fncKeyDate(this)');
            if (i == 0) strHtml += fncKeyHtml('年', 'fncKeyDatePart(this)');
            if (i == 1) strHtml += fncKeyHtml('月', 'fncKeyDatePart(this)');
            if (i == 2) strHtml += fncKeyHtml('日', 'fncKeyDatePart(this)');
            if (i == 3) strHtml += fncKeyHtml('←', 'fncKeyDateBack()') + fncKeyHtml('クリア', 'fncKeyDateClear()');
            strHtml += '<br />';
        }
        return '<div id="divKeysDate" class="cssKeys">' + strHtml + '</div>';
    }
    var strId = strKind == 'num' ? 'txtInputNum' : 'txtInputCode';
    strRows = strKind == 'num' ? ['789', '456', '123', '0'] : ['1234567890-', 'ABCDEFGHIJKLM', 'NOPQRSTUVWXYZ', ''];
    for (i = 0; i < strRows.length; i++) {
        for (j = 0; j < strRows[i].length; j++) strHtml += fncKeyHtml(strRows[i].charAt(j), "fncKeyAdd('" + strId + "',this)");
        if (i == strRows.length - 1) {
            strHtml += fncKeyHtml('←', "fncKeyBack('" + strId + "')") + fncKeyHtml('クリア', "fncKeyClear('" + strId + "')");
        }
        strHtml += '<br />';
    }
    return '<div id="' + (strKind == 'num' ? 'divKeysNum' : 'divKeysCode') + '" class="cssKeys">' + strHtml + '</div>';
}

// 読込時：キーが無いパネルに作る（inspection, personal）
function fncBuildKeys() {
    var strKinds = [['num', 'txtInputNum', 'divKeysNum'], ['date', 'txtInputDateG', 'divKeysDate'], ['code', 'txtInputCode', 'divKeysCode']];
    for (var i = 0; i < strKinds.length; i++) {
        var objBox = fncGet(strKinds[i][1]);
        if (objBox && !fncGet(strKinds[i][2])) {
            var objDiv = document.createElement('div');
            objDiv.innerHTML = fncKeysHtml(strKinds[i][0]);
            objBox.parentNode.parentNode.insertBefore(objDiv.firstChild, objBox.parentNode.nextSibling);
        }
    }
    if (fncGet('txtInputDateG')) {
        // 最初の空欄（全部あれば日）を入力先にする。欄をクリックしても選べる
        var strParts = ['txtInputDateD', 'txtInputDateM', 'txtInputDateY'];
        gstrDatePart = strParts[0];
        for (var j = 0; j < strParts.length; j++) {
            fncGet(strParts[j]).onclick = fncKeyDatePartBox;
            if (fncValue(strParts[j]).length == 0) gstrDatePart = strParts[j];
        }
        fncKeyDateSelect(gstrDatePart);
    }
}

function fncKeyMax(objBox) {
    return objBox.maxLength > 0 ? objBox.maxLength : 99;
}

function fncKeyAdd(strId, objKey) {
    var objBox = fncGet(strId);
    if (objBox.value.length < fncKeyMax(objBox)) objBox.value += objKey.value;
}

function fncKeyBack(strId) {
    var objBox = fncGet(strId);
    objBox.value = objBox.value.substring(0, objBox.value.length - 1);
}

function fncKeyClear(strId) {
    fncGet(strId).value = '';
}

// 日付：元号キーは txtInputDateG、数字は選択中の欄（年・月・日を付けて）
function fncKeyEra(objKey) {
    fncGet('txtInputDateG').value = objKey.value;
    if (fncValue('txtInputDateY').length == 0) fncKeyDateSelect('txtInputDateY');
}

function fncKeyDateSelect(strId) {
    var objOld = fncGet(gstrDatePart);
    objOld.className = objOld.className.replace(/ cssKeyTarget/g, '');
    gstrDatePart = strId;
    fncGet(strId).className += ' cssKeyTarget';
}

function fncKeyDatePart(objKey) {
    fncKeyDateSelect({ '年': 'txtInputDateY', '月': 'txtInputDateM', '日': 'txtInputDateD' }[objKey.value]);
}

function fncKeyDatePartBox() {
    fncKeyDateSelect(this.id);
}

function fncKeyDateUnit() {
    return { 'txtInputDateY': '年', 'txtInputDateM': '月', 'txtInputDateD': '日' }[gstrDatePart];
}

function fncKeyDate(objKey) {
    var objBox = fncGet(gstrDatePart);
    var strNum = objBox.value.replace(/[^0-9]/g, '');
    // 2桁入っている欄は入れ直し
    strNum = (strNum.length >= 2 ? '' : strNum) + objKey.value;
    objBox.value = strNum + fncKeyDateUnit();
    // 2桁入ったら次の欄へ
    if (strNum.length == 2 && gstrDatePart != 'txtInputDateD') {
        fncKeyDateSelect(gstrDatePart == 'txtInputDateY' ? 'txtInputDateM' : 'txtInputDateD');
    }
}

function fncKeyDateBack() {
    var objBox = fncGet(gstrDatePart);
    if (objBox.value.length == 0 && gstrDatePart != 'txtInputDateY') {
        fncKeyDateSelect(gstrDatePart == 'txtInputDateD' ? 'txtInputDateM' : 'txtInputDateY');
        objBox = fncGet(gstrDatePart);
    }
    var strNum = objBox.value.replace(/[^0-9]/g, '');
    strNum = strNum.substring(0, strNum.length - 1);
    objBox.value = strNum.length > 0 ? strNum + fncKeyDateUnit() : '';
}

function fncKeyDateClear() {
    fncGet('txtInputDateG').value = '';
    fncGet('txtInputDateY').value = '';
    fncGet('txtInputDateM').value = '';
    fncGet('txtInputDateD').value = '';
    fncKeyDateSelect('txtInputDateY');
}

// キーボードからもパネルのキーを押せる（数字・英字・-、BackSpace）
function fncKeyDown(objEvent) {
    objEvent = objEvent || window.event;
    var strIds = ['divKeysNum', 'divKeysDate', 'divKeysCode'];
    for (var i = 0; i < strIds.length; i++) {
        var objKeys = fncGet(strIds[i]);
        if (!objKeys || objKeys.offsetHeight == 0) continue;
        var strKey = objEvent.key == 'Backspace' ? '←' : String(objEvent.key).toUpperCase();
        var objInputs = objKeys.getElementsByTagName('input');
        for (var j = 0; j < objInputs.length; j++) {
            if (objInputs[j].value == strKey) {
                objInputs[j].click();
                if (objEvent.preventDefault) objEvent.preventDefault();
                return false;
            }
        }
    }
    return true;
}

// 読込時処理
function fncCommonLoad() {
    fncBuildKeys();
    fncListScrollLoad();
    var objBlock = fncGet('hidListRowBlock');
    fncSetRowMove('btnRowMoveUp', 'btnRowMoveDown', gstrListId, objBlock ? Math.max(1, parseInt(objBlock.value, 10) || 1) : 1);
    fncSetRowMove('btnSelectTownUp', 'btnSelectTownDown', 'sprSelectTown', 1);
    fncSetRowMove('btnSelectWardUp', 'btnSelectWardDown', 'sprSelectWard', 1);
    document.onkeydown = fncKeyDown;
    // サーバーからのメッセージ（表示後は空にする）
    var objMessage = fncGet('hidMessage');
    if (objMessage && objMessage.value.length > 0) {
        var strMessage = objMessage.value;
        objMessage.value = '';
        alert(strMessage);
    }
}

if (typeof window != 'undefined' && window.document) fncAddLoad(fncCommonLoad);
