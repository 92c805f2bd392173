// 抄本検索画面のスクリプト

// 投票区の←→：投票区は空か数字
function fncCheckWard() {
    return fncCheckNumber('txtWardCode', '投票区', false);
}

// 簿冊の←→：投票区が必要
function fncCheckBook() {
    return fncCheckNumber('txtWardCode', '投票区', true) && fncCheckNumber('txtBookNum', '簿冊', false);
}

// 頁の←→：投票区と簿冊が必要
function fncCheckPage() {
    return fncCheckNumber('txtWardCode', '投票区', true) && fncCheckNumber('txtBookNum', '簿冊', true) &&
        fncCheckNumber('txtPageNum', '頁', false);
}
