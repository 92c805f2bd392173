// ログイン画面のスクリプト

// 番号検索：ユーザーIDが必要
function fncCheckInputGetNumber() {
    return fncCheckNeed('txtUserID', 'ユーザーID');
}

// 確認：ユーザーIDと閲覧番号（数字）が必要
function fncCheckInputIdentify() {
    return fncCheckNeed('txtUserID', 'ユーザーID') && fncCheckNumber('txtInspectNumber', '閲覧番号', true);
}

// 申請日の検索：日付ごとに年月日すべて空か、すべて数字
function fncCheckInputDate() {
    for (var i = 1; i <= 2; i++) {
        var strIds = ['txtYear' + i, 'txtMonth' + i, 'txtDay' + i];
        var intCount = 0;
        for (var j = 0; j < strIds.length; j++) {
            if (fncValue(strIds[j]).length > 0) intCount++;
        }
        if (intCount == 0) continue;
        for (j = 0; j < strIds.length; j++) {
            if (!fncCheckNumber(strIds[j], '申請日', true)) return false;
        }
    }
    return true;
}

// ログイン：確認書類のどれかを選ぶか、その他を書く
function fncCheckInputLogin() {
    var objPanel = fncGet('pnlIdentify');
    if (!objPanel) return true;
    var objInputs = objPanel.getElementsByTagName('input');
    var blnBox = false;
    for (var i = 0; i < objInputs.length; i++) {
        if (objInputs[i].type == 'checkbox') {
            blnBox = true;
            if (objInputs[i].checked) return true;
        }
    }
    if (!blnBox || fncValue('txtIdentifyOther').length > 0) return true;
    alert('確認書類を選択してください。');
    return false;
}

// クリア：開始画面の入力を消す
fncAddLoad(function () {
    var objClear = fncGet('btnClear');
    if (!objClear) return;
    objClear.onclick = function () {
        fncGet('txtUserID').value = '';
        fncGet('txtInspectNumber').value = '';
        fncGet('txtUserID').focus();
        return false;
    };
});
