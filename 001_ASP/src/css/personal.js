// 特定個人画面のスクリプト

// 生年月日の入力終了：全部空（消す）か、元号と年があり、日は月があるときだけ
function fncCheckInputBDay() {
    var strG = fncValue('txtInputDateG'), strY = fncValue('txtInputDateY');
    var strM = fncValue('txtInputDateM'), strD = fncValue('txtInputDateD');
    if ((strG + strY + strM + strD).length == 0) return true;
    if (strG.length > 0 && strY.length > 0 && (strD.length == 0 || strM.length > 0)) return true;
    alert('生年月日の入力を確認してください。');
    return false;
}
