#!/bin/bash
# Installs the SMTP test server (npm package maildev) into .tools/maildev (git-ignored); the mailer (006) tests send to it.
set -e
cd "$(dirname "$0")/../.."
if [ ! -x .tools/maildev/node_modules/.bin/maildev ]; then
  mkdir -p .tools/maildev
  npm install --prefix .tools/maildev --no-audit --no-fund --loglevel=error maildev@2.2.1
fi
