// 抽出一覧画面のスクリプト

// 自動計算：抽出人数が必要
function fncCheckInputAutoSkip() {
    return fncCheckNumber('txtGetCount', '抽出人数', true);
}

// 次を取得：抽出人数・抽出間隔・抽出開始が必要
function fncCheckInputNextStart() {
    return fncCheckNumber('txtGetCount', '抽出人数', true) && fncCheckNumber('txtGetSkip', '抽出間隔', true) &&
        fncCheckNumber('txtGetStart', '抽出開始', true);
}

// 検索：該当者全員でなければ抽出人数・抽出開始・抽出間隔が必要
function fncCheckInputSearch() {
    var objAll = fncGet('chkAllShow');
    if (objAll && objAll.checked) return fncShowWait();
    return fncCheckNumber('txtGetCount', '抽出人数', true) && fncCheckNumber('txtGetStart', '抽出開始', true) &&
        fncCheckNumber('txtGetSkip', '抽出間隔', true) && fncShowWait();
}
