#!/usr/bin/env python3
"""Stand-in for the outside services the program sends to, which can't be had here. On 127.0.0.1:
  HTTP (default port 8025), answering as each service does, the reply computed from the request:
    POST /sms/send                   an SMS gateway (the enterprise's SmsApiUrl): form fields to, from,
                                     message; bearer token
    POST /<version>/<id>/messages    the WhatsApp Cloud API (web.config WhatsAppApiBaseUrl)
    POST /v1/chat/completions        the OpenAI chat-completions endpoint (web.config OpenAiChatCompletionsUrl)
    GET  /requests                   every request and mail received so far, as a JSON array
  SMTP (default port 2525): a sink that accepts every mail (the enterprise's SMTP host and port).
Each request and mail is also appended to a JSON-lines file (--log). scripts/start.sh starts and stops it.
Usage: python3 services.py [--http PORT] [--smtp PORT] [--log FILE]
"""
import argparse, email, email.policy, hashlib, json, re, sys, threading, time, warnings
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs

with warnings.catch_warnings():
    warnings.simplefilter("ignore", DeprecationWarning)
    import asyncore, smtpd  # Python 3.11 (Debian 12) still has them

RECEIVED, LOCK, LOG = [], threading.Lock(), None


def record(entry):
    entry["time"] = time.strftime("%Y-%m-%dT%H:%M:%S")
    with LOCK:
        RECEIVED.append(entry)
        if LOG:
            with open(LOG, "a", encoding="utf-8") as f:
                f.write(json.dumps(entry) + "\n")


def message_id(prefix, *parts):
    return prefix + hashlib.sha1("|".join(parts + (str(time.time()),)).encode()).hexdigest()[:24]


def sms(token, form):
    to, sender, text = (form.get(k, [""])[0] for k in ("to", "from", "message"))
    if not token:
        return 401, {"status": "error", "error": "Missing or invalid API token."}
    if not re.fullmatch(r"\d{8,15}", to):
        return 400, {"status": "error", "error": f"Invalid recipient number: {to!r}."}
    if not text:
        return 400, {"status": "error", "error": "Message text is required."}
    return 200, {"status": "queued", "to": to, "from": sender, "parts": (len(text) + 152) // 153 if len(text) > 160 else 1,
                 "message_id": message_id("sms-", to, text)}


def whatsapp(token, phone_number_id, body):
    def error(status, code, text):
        return status, {"error": {"message": text, "type": "OAuthException", "code": code, "fbtrace_id": message_id("", text)}}
    if not token:
        return error(401, 190, "Invalid OAuth access token - Cannot parse access token")
    if body.get("messaging_product") != "whatsapp":
        return error(400, 100, "(#100) The parameter messaging_product is required.")
    to = str(body.get("to", ""))
    if not re.fullmatch(r"\d{8,15}", to):
        return error(400, 100, f"(#100) Invalid parameter: to {to!r} is not a valid phone number.")
    if body.get("type") != "text" or not (body.get("text") or {}).get("body"):
        return error(400, 100, "(#100) The parameter text['body'] is required.")
    return 200, {"messaging_product": "whatsapp", "contacts": [{"input": to, "wa_id": to}],
                 "messages": [{"id": message_id("wamid.", phone_number_id, to, body["text"]["body"])}]}


def chat_completion(token, body):
    if not token.startswith("sk-"):
        shown = token[:3] + "*" * max(len(token) - 7, 0) + token[-4:] if len(token) > 7 else token
        return 401, {"error": {"message": f"Incorrect API key provided: {shown}.", "type": "invalid_request_error",
                               "param": None, "code": "invalid_api_key"}}
    messages = body.get("messages") or []
    question = next((m.get("content", "") for m in reversed(messages) if m.get("role") == "user"), "")
    system = next((m.get("content", "") for m in messages if m.get("role") == "system"), "")
    if not question:
        return 400, {"error": {"message": "'messages' must contain a user message.", "type": "invalid_request_error",
                               "param": "messages", "code": None}}
    title = re.search(r"Current page title: (.*)", system)
    answer = f'On "{title.group(1).strip() if title else "this page"}": you asked "{question}".'
    prompt_tokens, completion_tokens = sum(len(m.get("content", "").split()) for m in messages), len(answer.split())
    return 200, {"id": message_id("chatcmpl-", question), "object": "chat.completion", "created": int(time.time()),
                 "model": body.get("model", ""), "choices": [{"index": 0, "message": {"role": "assistant", "content": answer},
                                                               "finish_reason": "stop"}],
                 "usage": {"prompt_tokens": prompt_tokens, "completion_tokens": completion_tokens,
                           "total_tokens": prompt_tokens + completion_tokens}}


class Http(BaseHTTPRequestHandler):
    def reply(self, status, payload):
        data = json.dumps(payload).encode()
        self.send_response(status)
        self.send_header("Content-Type", "application/json")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        if self.path != "/requests":
            return self.reply(404, {"error": "not found"})
        with LOCK:
            self.reply(200, RECEIVED)

    def do_POST(self):
        text = self.rfile.read(int(self.headers.get("Content-Length") or 0)).decode("utf-8", "replace")
        auth = self.headers.get("Authorization") or ""
        token = auth[7:].strip() if auth.startswith("Bearer ") else ""
        whatsapp_path = re.fullmatch(r"/(v[\d.]+)/([^/]+)/messages", self.path)
        try:
            if self.path == "/sms/send":
                service, parsed = "sms", parse_qs(text, keep_blank_values=True)
                status, payload = sms(token, parsed)
                parsed = {k: v[0] for k, v in parsed.items()}
            elif whatsapp_path:
                service, parsed = "whatsapp", json.loads(text)
                status, payload = whatsapp(token, whatsapp_path.group(2), parsed)
            elif self.path == "/v1/chat/completions":
                service, parsed = "openai", json.loads(text)
                status, payload = chat_completion(token, parsed)
            else:
                return self.reply(404, {"error": f"No service at {self.path}."})
        except ValueError as e:
            service, parsed, status, payload = "invalid", text, 400, {"error": {"message": f"Invalid JSON body: {e}"}}
        record({"service": service, "path": self.path, "token": token, "request": parsed, "status": status, "reply": payload})
        self.reply(status, payload)

    def log_message(self, fmt, *args):
        sys.stderr.write("[services] " + fmt % args + "\n")


class Smtp(smtpd.SMTPServer):
    def process_message(self, peer, mailfrom, rcpttos, data, **kwargs):
        mail = email.message_from_bytes(data, policy=email.policy.default)
        body = mail.get_body(("plain", "html"))
        record({"service": "smtp", "from": mailfrom, "to": rcpttos, "header_from": str(mail["From"]), "header_to": str(mail["To"]),
                "subject": str(mail["Subject"]), "body": body.get_content() if body else ""})


def main():
    global LOG
    parser = argparse.ArgumentParser(description="Stand-in for the SMS gateway, WhatsApp Cloud API, OpenAI and SMTP.")
    parser.add_argument("--http", type=int, default=8025)
    parser.add_argument("--smtp", type=int, default=2525)
    parser.add_argument("--log")
    args = parser.parse_args()
    LOG = args.log
    http = ThreadingHTTPServer(("127.0.0.1", args.http), Http)
    threading.Thread(target=http.serve_forever, daemon=True).start()
    Smtp(("127.0.0.1", args.smtp), None, decode_data=False)
    print(f"[services] HTTP on 127.0.0.1:{args.http}, SMTP on 127.0.0.1:{args.smtp}", flush=True)
    asyncore.loop()


if __name__ == "__main__":
    main()
