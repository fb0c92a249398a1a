// 音声認識した言葉を WelroVik (SoundInServer) へ送り、その応答を表示して読み上げる
// mduExcel.eMODE_FLAG と同じビット
var NumberOnly = 1, LowerCase = 2, RemoveSpace = 4, Continuous = 8;
var flags = 0, keepCellFormat = 0;
var waiting = false; // 連続モードでないとき、応答を読み上げ終わるまで次の認識を始めない
var stopped = false; // 認識エラーの後は再読み込みまで止める
var rec;

function post(body) {
    return fetch("/", { method: "POST", body: body }).then(function (r) { return r.text(); });
}

function showModes() {
    var m = [(flags & NumberOnly) ? "数値入力" : "文字入力",
             (flags & LowerCase) ? "小文字モード" : "大文字モード",
             (flags & RemoveSpace) ? "空白除去" : "空白除去しない"];
    if (keepCellFormat) m.push("セルの表示形式を維持する");
    if (flags & Continuous) m.push("連続入力");
    document.getElementById("modes").textContent = m.join(" / ");
}

// 応答を表示して読み上げ、終わったら done を呼ぶ
function answer(text, done) {
    text = text.trim();
    if (text.charAt(0) == "'") text = text.substring(1); // 先頭の ' は文字列の印 (Excel と同じく表示しない)
    switch (text) {
        case "小文字モード": flags |= LowerCase; break;
        case "大文字モード": flags &= ~LowerCase; break;
        case "空白除去": flags |= RemoveSpace; break;
        case "空白除去しない": flags &= ~RemoveSpace; break;
        case "数値入力": flags |= NumberOnly; break;
        case "文字入力": flags &= ~NumberOnly; break;
    }
    showModes();
    document.getElementById("answer").textContent = text;
    if (text == "" || !window.speechSynthesis) { done(); return; }
    var u = new SpeechSynthesisUtterance(text);
    u.lang = "ja-JP";
    u.onend = u.onerror = done;
    speechSynthesis.speak(u);
}

function listen() {
    if (stopped) return;
    try { rec.start(); } catch (e) { } // 認識中なら何もしない
}

function heard() {
    waiting = false;
    if (!(flags & Continuous)) listen();
}

function start() {
    rec = new webkitSpeechRecognition();
    rec.lang = "ja-JP";
    rec.continuous = (flags & Continuous) != 0;
    rec.onresult = function (e) {
        for (var i = e.resultIndex; i < e.results.length; i++) {
            if (!e.results[i].isFinal) continue;
            var phrase = e.results[i][0].transcript;
            document.getElementById("phrase").textContent = phrase;
            waiting = !(flags & Continuous);
            var xx = ("0" + flags.toString(16).toUpperCase()).slice(-2);
            post("parameter1=" + encodeURIComponent(xx + "^" + phrase)).then(function (t) { answer(t, heard); }, heard);
        }
    };
    rec.onerror = function (e) {
        if (e.error == "no-speech") return; // 無音は続けて聞く
        stopped = true;
        post("parameter1=" + encodeURIComponent("Speech recognition error :" + e.error)).then(function (t) { answer(t, function () { }); });
    };
    rec.onend = function () {
        if (!waiting) listen();
    };
    listen();
}

window.onload = function () {
    post("inpmode_req=").then(function (t) {
        var m = JSON.parse(t);
        flags = (m.Number ? NumberOnly : 0) | (m.LowerCase ? LowerCase : 0) |
                (m.RemoveSpace ? RemoveSpace : 0) | (m.Continuous ? Continuous : 0);
        keepCellFormat = m.KeepCellFormat;
        showModes();
        start();
    });
};
