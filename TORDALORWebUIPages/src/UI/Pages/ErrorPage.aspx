<%@ Page AutoEventWireup="false" EnableViewState="false" %>
<!DOCTYPE html>
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
<title>ISec エラー</title>
</head>
<body>
<p>現在の動作モードでは、システムを実行できません。管理者に連絡してください。</p>
</body>
</html>
